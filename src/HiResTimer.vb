Option Strict On
Imports System.Runtime.InteropServices


Public Class HiResTimer
    ' Win API calls.
    <StructLayout(LayoutKind.Sequential)> Private Structure LARGE_INTEGER
        Dim lowpart As UInteger
        Dim highpart As Integer
    End Structure
    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, _
        ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Function QueryPerformanceCounter( _
        ByRef lpPerformanceCount As LARGE_INTEGER _
    ) As Integer
    End Function
    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, _
        ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Function QueryPerformanceFrequency( _
        ByRef lpFrequency As LARGE_INTEGER _
    ) As Integer
    End Function

    ' Module level variables that only need to be loaded once.
    Private period As Double = 0
    Private startTime As Double = 0
    Private timerFrequency As Double = 0
    Private bhasHiResCounter As Boolean = False

    ' Read-only properties.
    Public ReadOnly Property ElapsedTime() As Double
        Get
            Return period / timerFrequency
        End Get
    End Property
    Public ReadOnly Property HasHiResCounter() As Boolean
        Get
            Return bhasHiResCounter
        End Get
    End Property
    Public ReadOnly Property Frequency() As Double
        Get
            Return timerFrequency
        End Get
    End Property

    Public Sub StartTimer()
        ' From MDSN Web site:
        ' BOOL QueryPerformanceCounter(
        '   LARGE_INTEGER *lpPerformanceCount
        ' );
        ' lpPerformanceCount [Out]
        '   A pointer to a 64-bit signed integer variable that receives the 
        '   current performance-counter value.
        Dim liPerfCount As LARGE_INTEGER = New LARGE_INTEGER()
        Dim rc As Long = QueryPerformanceCounter(liPerfCount)
        startTime = liPerfCount.lowpart
        startTime += (liPerfCount.highpart * 4294967296)
    End Sub

    Public Sub StopTimer()
        ' Calculates the difference from start time when you call this function.
        ' Saves the data in the period variable.
        Dim curTime As Double
        Dim liPerfCount As LARGE_INTEGER = New LARGE_INTEGER()
        Dim rc As Long = QueryPerformanceCounter(liPerfCount)
        curTime = liPerfCount.lowpart
        curTime += (liPerfCount.highpart * 4294967296)
        period = curTime - startTime
    End Sub

    Public Sub New()
        ' Get the frequency of the timer.
        ' Only need to do this once.
        Dim rc As Long = 0
        Dim liFrequency As LARGE_INTEGER = New LARGE_INTEGER()
        rc = QueryPerformanceFrequency(liFrequency)
        If (rc <> 0) Then
            ' High-resolution counter detected, set appropriate internal values.
            bhasHiResCounter = True
            timerFrequency = liFrequency.lowpart
            timerFrequency += (liFrequency.highpart * 4294967296)
        End If
    End Sub
End Class
