''' <summary>
''' Shrinks or enlarges a Windows Forms form and every control nested inside it so the form fits a
''' chosen percentage of the screen's working area. SubRidimensiona stores the font options in
''' shared fields and computes a single scale factor. SubVariaSecondoRapporto then applies that
''' factor to the form and, recursively, to each control's position, size, font and any ListView
''' column widths. Because the font options live in shared fields, calling SubVariaSecondoRapporto
''' directly reuses whatever options the last SubRidimensiona call left behind, or False if it was
''' never called.
''' </summary>
Public Class ClasseRidimensionaForm
    Enum Dimensione
        Verticale
        Orizzontale
    End Enum

    'Impostazioni di in quale modo ridimensionare il form quando le risoluzioni sono disallineate: 
    Private Shared TmpModificoFont As Boolean, TmpMettoGrassetto As Boolean, _
            FlagEscludoMettoGrassettoSuButtonsLabels As Boolean
    'Coefficiente varia da 0 a 100 e rappresenta la percentuale
    'del form originario che ci vogliamo portare a schermo
    Public Shared Sub SubRidimensiona(ByRef F As Form, ByVal Coefficiente As Integer, _
            ByVal ModificoFont As Boolean, ByVal MettoGrassetto As Boolean, _
            ByVal MettoGrassettoAncheSuBottoniELabel As Boolean)
        ' The options are kept in shared fields because RidimensionaFontDelControllo is reached
        ' deep inside the recursion and reads them there instead of taking them as parameters.
        TmpModificoFont = ModificoFont
        TmpMettoGrassetto = MettoGrassetto
        ' The flag is stored inverted: True means buttons and labels are excluded from bolding.
        FlagEscludoMettoGrassettoSuButtonsLabels = Not MettoGrassettoAncheSuBottoniELabel
        Dim RapportoW As Double
        Dim RapportoH As Double
        Dim Rapporto As Double

        RapportoW = FnzRapportoTraSchermoEForm(F, Dimensione.Orizzontale)
        RapportoH = FnzRapportoTraSchermoEForm(F, Dimensione.Verticale)
        Rapporto = RapportoW
        ' Coefficiente / 100 is floating-point division in VB, so 90 gives 0.9.
        Rapporto *= Coefficiente / 100
        RapportoH *= Coefficiente / 100
        ' The smaller ratio wins so both dimensions fit and the aspect ratio is kept. For example,
        ' with a 1280x1024 area, a 1600x1200 form and Coefficiente 90, width gives 0.8*0.9=0.72
        ' and height gives 0.853*0.9=0.768, so the factor is 0.72.
        If Rapporto > RapportoH Then Rapporto = RapportoH

        SubVariaSecondoRapporto(F, Rapporto)
    End Sub

    Public Shared Function FnzRapportoTraSchermoEForm(ByRef F As Form, _
            ByVal D As Dimensione) As Double
        Dim risoluzioneW As Integer, risoluzioneH As Integer
        Dim rapporto As Double

        SubRilevaRisoluzione(F, risoluzioneW, risoluzioneH)

        Select Case D
            Case Dimensione.Orizzontale
                ' A result above 1 means the form is smaller than the area and will be enlarged.
                rapporto = risoluzioneW / F.Width
            Case Dimensione.Verticale
                rapporto = risoluzioneH / F.Height
        End Select

        Return rapporto
    End Function

    Private Shared Sub SubRilevaRisoluzione(ByRef IlForm As Form, _
            ByRef Orizzontale As Integer, ByRef Verticale As Integer)
        Dim rect As Rectangle
        Dim pnt As Point

        ' The default Point (0,0) selects the working area of the screen containing the origin.
        ' The working area excludes taskbars.
        rect = Screen.GetWorkingArea(pnt)

        Verticale = rect.Height
        Orizzontale = rect.Width
    End Sub

    Public Shared Sub SubVariaSecondoRapporto(ByRef F As Form, ByVal Rapporto As Double)
        Dim err As Exception
        Try
            ' CInt rounds to the nearest integer. A failure here is ignored, so the controls are
            ' still scaled.
            F.Width = CInt(F.Width * Rapporto)
            F.Height = CInt(F.Height * Rapporto)
        Catch err
        End Try

        Dim ctl As Control
        ' Only direct children are listed here. Deeper levels are reached by the recursion below.
        For Each ctl In F.Controls
            RidimensionoControlloEControlliEventualmenteContenuti(ctl, Rapporto)
        Next
    End Sub

    Private Shared Sub RidimensionoControlloEControlliEventualmenteContenuti(ByRef ctl As Control, _
            ByVal Rapporto As Double)
        'Ti ribidimensiono me stesso
        RidimensionaIlControllo(ctl, Rapporto)
        'E se hai altri controlli figli, ribidimensiona tutti quanti
        'Essendo che una listView può avere una View a dettaglio, anche
        'quella si ridimensiona
        Dim c As Control
        For Each c In ctl.Controls
            ' Each child is scaled after its parent. Child coordinates are relative to the parent,
            ' so layouts stay proportional.
            RidimensionoControlloEControlliEventualmenteContenuti(c, Rapporto)
        Next
    End Sub

    Private Shared Sub RidimensionaIlControllo(ByRef ctl As Control, _
            ByVal Rapporto As Double)
        Try
            ' Position is scaled together with size so gaps between controls shrink by the same
            ' factor.
            ctl.Left = CInt(ctl.Left * Rapporto)
            ctl.Top = CInt(ctl.Top * Rapporto)
            ctl.Width = CInt(ctl.Width * Rapporto)
            ctl.Height = CInt(ctl.Height * Rapporto)
            If TypeOf ctl Is ListView Then
                Try
                    AdattaColonneSeCiSono(ctl, Rapporto)
                Catch ex As Exception
                End Try
            End If
            ' The font step has its own Try, so a font failure does not undo the geometry already
            ' applied.
            Try
                RidimensionaFontDelControllo(ctl, Rapporto)
            Catch ex As Exception
            End Try
        Catch ex As Exception : End Try
    End Sub

    Private Shared Sub RidimensionaFontDelControllo(ByRef Ct As Control, _
            ByVal R As Double)
        Try
            Dim size As Double, style As FontStyle, _
                NomeFont As String, fnt As Font
            size = Ct.Font.Size
            style = Ct.Font.Style
            NomeFont = Ct.Font.Name
            Dim size2 As Double = size

            ' The style is replaced, not combined, so any italic or underline on the original font
            ' is lost.
            If TmpMettoGrassetto Then
                If FlagEscludoMettoGrassettoSuButtonsLabels Then
                    If Not TypeOf Ct Is Button And Not TypeOf Ct Is Label Then
                        style = FontStyle.Bold
                    Else
                        style = FontStyle.Regular
                    End If
                Else
                    style = FontStyle.Bold
                End If
            Else
                style = FontStyle.Regular
            End If

            If TmpModificoFont Then
                ' For example, a 10pt font with R 0.72 becomes 7.2pt.
                size2 = size * R
            Else
                size2 = size
            End If

            fnt = New System.Drawing.Font(NomeFont, CSng(size2), style)
            Ct.Font = fnt
        Catch
        End Try
    End Sub

    Private Shared Sub AdattaColonneSeCiSono(ByRef ct As Control, _
            ByVal R As Double)
        Dim c As ColumnHeader
        For Each c In DirectCast(ct, ListView).Columns
            ' Column widths are not part of the ListView's size, so they need scaling separately.
            c.Width = CInt(c.Width * R)
        Next
    End Sub
End Class
