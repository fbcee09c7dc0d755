Imports System.ComponentModel

Namespace MenuExtender
    ''' <summary>
    ''' Draws the owner-drawn items given to it (SetExtEnable) with the image of pImageList at the
    ''' item's index (SetImageIndex) before the text, in Font or, with SystemFont, the menu font.
    ''' </summary>
    Public Class MenuExtender
        Inherits System.ComponentModel.Component

        Private Const IMG As Integer = 16
        Private Const MARGINE As Integer = 4

        Public Font As Font
        Public pImageList As ImageList
        Public SystemFont As Boolean

        Private ReadOnly m_abilitati As New List(Of MenuItem)
        Private ReadOnly m_immagini As New Dictionary(Of MenuItem, Integer)

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            MyBase.New()
            container.Add(Me)
        End Sub

        ''' <summary>The item is drawn by this extender (True) or left to Windows.</summary>
        Public Sub SetExtEnable(ByVal item As Object, ByVal enable As Boolean)
            Dim mi As MenuItem = CType(item, MenuItem)
            If enable AndAlso Not m_abilitati.Contains(mi) Then
                m_abilitati.Add(mi)
                AddHandler mi.MeasureItem, AddressOf Misura
                AddHandler mi.DrawItem, AddressOf Disegna
            ElseIf Not enable AndAlso m_abilitati.Contains(mi) Then
                m_abilitati.Remove(mi)
                RemoveHandler mi.MeasureItem, AddressOf Misura
                RemoveHandler mi.DrawItem, AddressOf Disegna
            End If
        End Sub

        ''' <summary>Index in pImageList of the item's image; -1 for none.</summary>
        Public Sub SetImageIndex(ByVal item As Object, ByVal index As Integer)
            m_immagini(CType(item, MenuItem)) = index
        End Sub

        Private Function Carattere() As Font
            If SystemFont OrElse Font Is Nothing Then Return SystemInformation.MenuFont
            Return Font
        End Function

        Private Sub Misura(ByVal sender As Object, ByVal e As MeasureItemEventArgs)
            Dim mi As MenuItem = CType(sender, MenuItem)
            Dim dim_ As SizeF = e.Graphics.MeasureString(mi.Text, Carattere())
            e.ItemWidth = IMG + 3 * MARGINE + CInt(Math.Ceiling(dim_.Width))
            e.ItemHeight = Math.Max(IMG, CInt(Math.Ceiling(dim_.Height))) + MARGINE
        End Sub

        Private Sub Disegna(ByVal sender As Object, ByVal e As DrawItemEventArgs)
            Dim mi As MenuItem = CType(sender, MenuItem)
            Dim selezionato As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
            Dim sfondo As Color = If(selezionato, SystemColors.Highlight, SystemColors.Menu)
            Dim testo As Color = If(Not mi.Enabled, SystemColors.GrayText, If(selezionato, SystemColors.HighlightText, SystemColors.MenuText))

            Using b As New SolidBrush(sfondo)
                e.Graphics.FillRectangle(b, e.Bounds)
            End Using

            Dim indice As Integer = -1
            If m_immagini.ContainsKey(mi) Then indice = m_immagini(mi)
            If Not pImageList Is Nothing AndAlso indice >= 0 AndAlso indice < pImageList.Images.Count Then
                e.Graphics.DrawImage(pImageList.Images(indice), e.Bounds.Left + MARGINE, e.Bounds.Top + (e.Bounds.Height - IMG) \ 2, IMG, IMG)
            End If

            Dim area As New Rectangle(e.Bounds.Left + IMG + 2 * MARGINE, e.Bounds.Top, e.Bounds.Width - IMG - 2 * MARGINE, e.Bounds.Height)
            Using sf As New StringFormat
                sf.LineAlignment = StringAlignment.Center
                Using b As New SolidBrush(testo)
                    e.Graphics.DrawString(mi.Text, Carattere(), b, area, sf)
                End Using
            End Using
        End Sub

    End Class
End Namespace
