Imports System.Drawing.Drawing2D


Public Class frmSplashScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OnPaintBackground reads this bitmap's size, so a SetBackgroundBitmap overload must run
    ''' before the form is first painted.
    ''' </summary>
    Protected bmpBackground As Bitmap = Nothing

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        InizializzaForm()

    End Sub

    ''' <summary>
    ''' With no border and no taskbar entry, only the bitmap's shape is visible.
    ''' </summary>
    Public Sub InizializzaForm()
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ShowInTaskbar = False

    End Sub

    'This method takes the Bitmap supplied and produces a Region with the
    'same shape as the non-transparent parts of the Image.
    'It does this by running through each pixel.
    Protected Function BitmapToRegion(ByVal bitmap As Bitmap, _
                            ByVal transparencyColor As Color) As Region
        If bitmap Is Nothing Then
            Throw New ArgumentNullException("Bitmap", _
                                       "Bitmap cannot be Nothing!")
        End If

        Dim height As Integer = bitmap.Height
        Dim width As Integer = bitmap.Width

        Dim path As GraphicsPath = New GraphicsPath

        For Y As Integer = 0 To height - 1
            For X As Integer = 0 To width - 1
                Dim startX As Integer = X

                ' Each run of pixels that differ from the transparency colour becomes one
                ' rectangle one pixel high. The For loop then steps past the transparent pixel
                ' that ended the run. For example, a row of transparent, solid, solid,
                ' transparent, solid gives rectangles at X 1 with width 2 and at X 4 with width 1.
                ' The ARGB values are compared, so a named colour such as Color.White matches too.
                While X < width AndAlso _
                    bitmap.GetPixel(X, Y).ToArgb() <> _
                    transparencyColor.ToArgb()
                    X += 1
                End While

                If X <> startX Then
                    path.AddRectangle(New Rectangle(startX, Y, X - _
                                                    startX, 1))
                End If
            Next
        Next

        ' The region keeps its own copy of the shape, so the path can be disposed here.
        Dim region As Region = New Region(path)
        path.Dispose()

        Return region
    End Function

    Public Sub SetBackgroundBitmap( _
ByVal strFilename As String, _
ByVal transparencyColor As Color)
        ' The background is loaded, then we resize the form to fit the
        ' background bitmap. The window region is set to the non-
        ' transparent parts of the bitmap.

        bmpBackground = New Bitmap(strFilename)

        ' The form is sized to the bitmap before the region is set, so region coordinates match
        ' pixel coordinates.
        MyBase.Width = bmpBackground.Width
        MyBase.Height = bmpBackground.Height

        MyBase.Region = BitmapToRegion(bmpBackground, _
        transparencyColor)

    End Sub

    Public Sub SetBackgroundBitmap( _
                ByVal image As Image, _
                ByVal transparencyColor As Color)

        ' The form works on a copy, so the caller may dispose its image.
        bmpBackground = New Bitmap(image)

        MyBase.Width = bmpBackground.Width
        MyBase.Height = bmpBackground.Height

        MyBase.Region = BitmapToRegion(bmpBackground, _
        transparencyColor)

    End Sub

    ''' <summary>
    ''' No region is set here, so the whole rectangle stays visible.
    ''' </summary>
    Public Sub SetBackgroundBitmap( _
                ByVal image As Image)

        bmpBackground = New Bitmap(image)
        MyBase.Width = bmpBackground.Width
        MyBase.Height = bmpBackground.Height


    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim gr As Graphics = e.Graphics
        gr.PageUnit = GraphicsUnit.Pixel

        ' The background is drawn off-screen first and then copied to the form in one call.
        Dim bmpBuffer As Bitmap = New Bitmap(bmpBackground.Width, _
                                           bmpBackground.Height)
        Dim g As Graphics = System.Drawing.Graphics.FromImage( _
                                                          bmpBuffer)


        If Not bmpBackground Is Nothing Then
            g.DrawImage(bmpBackground, 0, 0, _
                bmpBackground.Width, _
                bmpBackground.Height)



        End If

        gr.DrawImage(bmpBuffer, 0, 0)
        g.Dispose()
        bmpBuffer.Dispose()

    End Sub

End Class
