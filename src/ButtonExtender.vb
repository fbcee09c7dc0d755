' Lets the user drag this button's parent with the left mouse button. A press stores the cursor's
' negated position inside the button. Each move re-places the parent so that point stays under the
' cursor, and saves the result in main.configMnk.
Imports System

Partial Public Class ButtonExtender

    Private m_posX As Integer = 0
    Private m_posY As Integer = 0
    Private m_mouseOffset As System.Drawing.Point

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Me.New()

        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' MouseDown is attached here by AddHandler, while MouseMove is bound through Handles, so
        ' both handlers run on this instance.
        AddHandler Me.MouseDown, AddressOf btnMouseDown
    End Sub

    ''' <summary>
    ''' Keeps where the button was pressed: the offset from the cursor to the button's corner,
    ''' which btnMouseMove keeps while dragging.
    ''' </summary>
    Private Sub btnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.m_mouseOffset = New System.Drawing.Point(-e.X, -e.Y)
    End Sub

    Private Sub btnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            Dim newP As Point = System.Windows.Forms.Form.MousePosition
            newP.Offset(Me.m_mouseOffset.X, Me.m_mouseOffset.Y)
            ' Subtracting the button's location turns the wanted button corner into the parent's
            ' corner: cursor (500,400), press at (10,5) and button at (20,30) give newP (490,395)
            ' and parent (470,365).
            Dim formP As Point = New Point(newP.X - Me.Location.X, newP.Y - Me.Location.Y)
            Me.Parent.Location = formP
            main.configMnk.Xpos = formP.X
            main.configMnk.Ypos = formP.Y
        End If

    End Sub

End Class
