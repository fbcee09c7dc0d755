' Lets the user pick a date with three combo boxes for day, month name and year, and returns it
' through DataImpostata after OK. The constructor stores the display mode and an optional starting
' date. Load fills the combo texts from that date or from localized placeholders, then loads the
' item lists. Changing the month or the year rebuilds the day list to that month's length and
' resets a day that no longer fits. The OK handler joins the three texts into a "day-month-year"
' string and parses it, and in MA mode it forces the day to 1.
Imports log4net
''' <summary>
''' Form per la scelta di una data.
''' COstruisce una combo di date.
''' </summary>
Public Class frmDate

    'Classe per il logging
    Private ReadOnly log As ILog = _
     LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

#Region " Classe Interna "

    ''' <summary>
    ''' Display mode chosen by the caller: MA disables the day combo so only month and year are
    ''' picked, and GMA keeps all three combos active.
    ''' </summary>
    Public Enum VISUALIZZA
        MA
        GMA
    End Enum

#End Region

#Region " Variabili "

    Private m_visualizzazione As VISUALIZZA
    ''' <summary>
    ''' Left at Date's default value (year 1) when no usable date is passed; Load tests Year &gt; 1
    ''' to tell the two cases apart.
    ''' </summary>
    Private m_oldDate As Date
    ''' <summary>
    ''' Localized month names in calendar order; index 0 is January, so a month number maps with
    ''' Month - 1, and the same array fills the month combo.
    ''' </summary>
    Private m_listaMesi As String() = { _
                                            main.frm_Date_Gennaio, _
                                            main.frm_Date_Febbraio, _
                                            main.frm_Date_Marzo, _
                                            main.frm_Date_Aprile, _
                                            main.frm_Date_Maggio, _
                                            main.frm_Date_Giugno, _
                                            main.frm_Date_Luglio, _
                                            main.frm_Date_Agosto, _
                                            main.frm_Date_Settembre, _
                                            main.frm_Date_Ottobre, _
                                            main.frm_Date_Novembre, _
                                            main.frm_Date_Dicembre
                                    }

#End Region

#Region " Costanti "


    ''' <summary>
    ''' Placeholder texts shown before a choice; the change handlers compare against them so that an
    ''' unchosen day or year is never passed to CInt.
    ''' </summary>
    Private DEFAULT_DAY As String = main.frm_Date_DefaultDay    'Valore Iniziale combo giorni
    Private DEFAULT_MESE As String = main.frm_Date_DefaultMonth   'valore Iniziale combo mesi
    Private DEFAULT_YEAR As String = main.frm_Date_DefaultYear  'valore iniziale combo anni


#End Region

#Region " Costruttore "

    ''' <summary>
    ''' An empty or unparseable dataVecchia is ignored and leaves m_oldDate unset, so the form
    ''' starts on the placeholders.
    ''' </summary>
    Public Sub New(ByVal modalitaVisualizzazione As VISUALIZZA, Optional ByVal dataVecchia As String = "")

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_visualizzazione = modalitaVisualizzazione

        If dataVecchia <> "" AndAlso IsDate(dataVecchia) Then
            m_oldDate = CDate(dataVecchia)
        End If

    End Sub

#End Region

#Region " Load "

    Private Sub frmDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = main.icoForm

        Try
            Me.Text = main.strProductName
            Me.lblDescription.Text = main.frm_Date_Description
            Me.btnOk.Text = "OK"


            If m_visualizzazione = VISUALIZZA.MA Then
                'mmgg visualizzati solo mm
                Me.cbDay.Enabled = False
            End If

            ' Example: a starting date of 15 March 2020 gives day "15", month m_listaMesi(2) and
            ' year "2020".
            If m_oldDate.Year > 1 Then
                'se aperto con data esistente , la imposto di default
                Me.cbDay.Text = m_oldDate.Day.ToString()
                Me.cbMese.Text = Me.m_listaMesi(m_oldDate.Month - 1)
                Me.cbYear.Text = m_oldDate.Year.ToString()
            Else
                Me.cbDay.Text = DEFAULT_DAY
                Me.cbMese.Text = DEFAULT_MESE
                Me.cbYear.Text = DEFAULT_YEAR
            End If

            ' The day list starts with 31 entries; the month and year handlers rebuild it when
            ' those combos change.
            Me.CaricaGiorni(31)
            Me.CaricaMesi()
            Me.CaricaAnni()

        Catch ex As Exception
            ' Any failure while filling the form is only logged, so the form still opens with
            ' whatever was set before the error.
            log.Error("#190# Catturata Eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
        End Try

    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Holds the date parsed by the OK handler and stays at Date's default value unless OK parsed a
    ''' valid date, so callers should check for DialogResult.OK first.
    ''' </summary>
    Public ReadOnly Property DataImpostata() As Date
        Get
            Return Me.m_date
        End Get
    End Property

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Adds the strings "1" through lastDay, so lastDay 28 gives "1".."28"; callers clear the list
    ''' first when they rebuild it.
    ''' </summary>
    Private Sub CaricaGiorni(ByVal lastDay As Integer)

        Dim i As Integer

        For i = 0 To lastDay - 1
            Me.cbDay.Items.Add((i + 1).ToString())
        Next

    End Sub

    Private Sub CaricaMesi()

        Me.cbMese.Items.AddRange(Me.m_listaMesi)

    End Sub

    Private Sub CaricaAnni()

        Dim i As Integer

        ' Fixed range from 1900 to 2100 inclusive, which is 201 entries.
        For i = 1900 To 2100
            Me.cbYear.Items.Add(i.ToString())
        Next

    End Sub

#End Region

#Region " Eventi "


    Private Sub cbYear_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbYear.TextChanged

        Try

            ' Only February depends on the year; a year still on the placeholder is skipped
            ' because CInt cannot convert it.
            If Me.cbYear.Text <> DEFAULT_YEAR AndAlso Me.cbMese.SelectedIndex = main.MESI.Febbraio Then

                ' Example: 2023 is not a leap year, so the list becomes 1..28 and a chosen 29, 30
                ' or 31 reverts to the placeholder; 2024 gives 1..29.
                If Not System.DateTime.IsLeapYear(CInt(Me.cbYear.Text)) Then

                    Me.cbDay.Items.Clear()
                    Me.CaricaGiorni(28)

                    ' AndAlso short-circuits, so CInt runs only on a real day number and never on
                    ' the placeholder text.
                    If Me.cbDay.Text <> DEFAULT_DAY AndAlso CInt(Me.cbDay.Text) > 28 Then
                        Me.cbDay.Text = DEFAULT_DAY
                    End If

                Else

                    Me.cbDay.Items.Clear()
                    Me.CaricaGiorni(29)

                    If Me.cbDay.Text <> DEFAULT_DAY AndAlso CInt(Me.cbDay.Text) > 29 Then
                        Me.cbDay.Text = DEFAULT_DAY
                    End If

                End If

            End If

        Catch ex As Exception
            log.Error("#191# Catturata Eccezione: " + ex.ToString() + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
        End Try

    End Sub

    Private Sub cbMese_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMese.TextChanged

        Try

            ' The case values are main.MESI members, compared with the selected index in the month
            ' list.
            Select Case Me.cbMese.SelectedIndex
                Case MESI.Gennaio, MESI.Marzo, MESI.Maggio, MESI.Luglio, MESI.Agosto, MESI.Ottobre, MESI.Dicembre
                    Me.cbDay.Items.Clear()
                    Me.CaricaGiorni(31)

                ' When the year is still on the placeholder, February takes the Else branch and
                ' gets 29 days, so the 29th can be chosen before the year is known.
                Case MESI.Febbraio

                    If Me.cbYear.Text <> DEFAULT_YEAR AndAlso Not System.DateTime.IsLeapYear(CInt(Me.cbYear.Text)) Then

                        Me.cbDay.Items.Clear()
                        Me.CaricaGiorni(28)

                        If Me.cbDay.Text <> DEFAULT_DAY AndAlso CInt(Me.cbDay.Text) > 28 Then
                            Me.cbDay.Text = DEFAULT_DAY
                        End If

                    Else

                        Me.cbDay.Items.Clear()
                        Me.CaricaGiorni(29)

                        If Me.cbDay.Text <> DEFAULT_DAY AndAlso CInt(Me.cbDay.Text) > 29 Then
                            Me.cbDay.Text = DEFAULT_DAY
                        End If

                    End If

                ' For thirty-day months only day 31 has to be dropped; values up to 30 stay valid.
                Case MESI.Aprile, MESI.Giugno, MESI.Settembre, MESI.Novembre
                    Me.cbDay.Items.Clear()
                    Me.CaricaGiorni(30)

                    If Me.cbDay.Text <> DEFAULT_DAY AndAlso CInt(Me.cbDay.Text) = 31 Then
                        Me.cbDay.Text = DEFAULT_DAY
                    End If

            End Select

        Catch ex As Exception
            log.Error("#192# Catturata Eccezione: " + ex.ToString() + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
        End Try

    End Sub

#End Region

    Private m_date As Date

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Try

            ' MA mode forces day 1 so the joined string still parses as a full date.
            If Me.m_visualizzazione = VISUALIZZA.MA Then
                'giorno a caso, devo ritornare cmq una data
                'anche se ho visualizzato solo mm
                Me.cbDay.Text = "1"
            End If

            ' Example: "5", the name of March and "2020" give "5-<month name>-2020", which IsDate
            ' and CDate parse with the current culture's month names.
            Dim strData As String = Me.cbDay.Text & "-" & Me.cbMese.Text & "-" & Me.cbYear.Text

            If IsDate(strData) Then

                Me.m_date = CDate(strData)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()

            Else

                ' Text that does not form a real date keeps the form open and shows the localized
                ' message, without setting DialogResult.
                MsgBox(main.frm_Date_NotValid)

            End If


        Catch ex As Exception
            log.Error("#193# Catturata Eccezione: " + ex.ToString() + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
        End Try

    End Sub

End Class
