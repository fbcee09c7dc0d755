''' <summary>
''' Keeps an in-memory, insertion-ordered list of URLs, each with two flags. Every lookup goes
''' through Find's linear scan, so Add rejects duplicates and the other methods report unknown URLs.
''' </summary>
Public Class CHistoryUrl
    Private Class HistoryItem
        Public url As String
        Public AccessoEffettuato As Boolean
        Public InBrowser As Boolean
        Public Sub New()
            Me.url = ""
            Me.AccessoEffettuato = False
            Me.InBrowser = False
        End Sub
    End Class

    ''' <summary>
    ''' Add is the only method that adds items, so every element is a HistoryItem and the casts
    ''' hold.
    ''' </summary>
    Private HistoryChache As ArrayList
    Public Sub New()
        Me.HistoryChache = New ArrayList
    End Sub

    ''' <summary>
    ''' Returns the index of the first matching url, or -1 when nothing matches, including when the
    ''' list is empty.
    ''' </summary>
    Public Function Find(ByVal url As String) As Integer
        Dim obj As New HistoryItem
        Dim i As Integer

        For i = 0 To Me.HistoryChache.Count - 1
            obj = CType(Me.HistoryChache(i), HistoryItem)
            If obj.url = url Then
                obj = Nothing
                Return i
            End If
        Next

        obj = Nothing
        Return -1
    End Function

    Public Function Add(ByVal url As String, Optional ByVal bAccEffettuato As Boolean = False, Optional ByVal NowinBrowser As Boolean = True) As Boolean
        Dim obj As HistoryItem

        ' If the URL is already present, the existing entry's flags stay as they are.
        If Me.Find(url) < 0 Then
            obj = New HistoryItem
            obj.url = url
            obj.AccessoEffettuato = bAccEffettuato
            obj.InBrowser = NowinBrowser
            Me.HistoryChache.Add(obj)
            obj = Nothing
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetAccessoEffettuato(ByVal url As String, ByVal value As Boolean) As Boolean
        Dim index As Integer

        index = Me.Find(url)
        If index >= 0 Then
            CType(Me.HistoryChache(index), HistoryItem).AccessoEffettuato = value
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' An unknown URL also returns False, so False cannot tell a missing entry from a cleared flag.
    ''' </summary>
    Public Function GetAccessoEffettuato(ByVal url As String) As Boolean
        Dim index As Integer

        index = Me.Find(url)
        If index >= 0 Then
            Return CType(Me.HistoryChache(index), HistoryItem).AccessoEffettuato
        Else
            Return False
        End If
    End Function

    Public Function SetInBrowser(ByVal url As String, ByVal value As Boolean) As Boolean
        Dim index As Integer

        index = Me.Find(url)
        If index >= 0 Then
            CType(Me.HistoryChache(index), HistoryItem).InBrowser = value
            Return True
        Else
            Return False
        End If
    End Function

End Class
