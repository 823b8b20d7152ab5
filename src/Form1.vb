' Sets the desktop wallpaper from an image file named on the command line, then exits without
' showing the form. Form1_Load reads a file path and a fit mode, loads the image into picOriginal,
' and either saves it unscaled or, in mode 1 when it exceeds the primary screen, scales it into
' picWallPaper through ThumbnailInFrame. The result is written as wallpaper.bmp beside the
' executable and handed to SystemParametersInfo. Failures are shown in message boxes, and Load
' always ends by closing the form.
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class Form1
    Private Const SPI_SETDESKWALLPAPER As Integer = 20
    Private Const SPIF_UPDATEINIFILE As Integer = &H1
    Private Const SPIF_SENDWININICHANGE As Integer = &H2
    Private nInterpolationMode As Integer
    Private sImageFile As String
    Private nFitMode As Byte
    Private nBMWidth As Integer
    Private nBMHeight As Integer
    Private nThumbWidth As Integer
    Private nThumbHeight As Integer

    ''' <summary>
    ''' lpvParam carries the wallpaper file path as a string, and Auto picks the character set for
    ''' the platform.
    ''' </summary>
    Private Declare Auto Function SystemParametersInfo Lib "user32.dll" Alias "SystemParametersInfo" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(Form1)
    End Sub 'Main

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub 'New

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Parametres() As String
        Dim sAppPath As String      ' Path de l'application
        Dim sWallPaperFile As String

        ' The form stays hidden while the wallpaper is set; the Close at the end of Load ends the
        ' message loop that Main started, so the program exits.
        Me.Visible = False

        sAppPath = Application.StartupPath
        ' StartupPath may lack a trailing separator, and adding one lets a file name be appended
        ' directly.
        If Not sAppPath.EndsWith(Path.DirectorySeparatorChar.ToString) Then sAppPath &= Path.DirectorySeparatorChar

        Parametres = Environment.GetCommandLineArgs

        ' Element 0 is the program path, so an upper bound of 2 means exactly two user arguments:
        ' FILENAME, then RESIZEMODE.
        If Parametres.GetUpperBound(0) = 2 Then
            sImageFile = Parametres(1)


            Me.Cursor = Cursors.WaitCursor

            picWallPaper.Width = Screen.PrimaryScreen.Bounds.Width
            picWallPaper.Height = Screen.PrimaryScreen.Bounds.Height

            ' Fixed output path, so each run overwrites the same bitmap that the desktop points
            ' to.
            sWallPaperFile = sAppPath & "wallpaper.bmp"

            Try
                ' A non-numeric value, or one outside 0-255, throws here, and the Catch shows it.
                nFitMode = Convert.ToByte(Parametres(2))
                If File.Exists(sImageFile) Then
                    picOriginal.Image = Drawing.Image.FromFile(sImageFile)

                    Select Case nFitMode '. 0=Normal 1=Garder le ratio
                        Case 0
                            picOriginal.SizeMode = Windows.Forms.PictureBoxSizeMode.Normal
                            picWallPaper.SizeMode = Windows.Forms.PictureBoxSizeMode.Normal

                            ' Mode 0 converts the image to BMP at its own size, with no scaling.
                            picOriginal.Image.Save(sWallPaperFile, ImageFormat.Bmp)
                        Case 1
                            ' Mode 1 scales only when the image is wider or taller than the
                            ' primary screen; smaller images are saved unchanged.
                            If picOriginal.Image.Width > Screen.PrimaryScreen.Bounds.Width Then
                                If picOriginal.Image.Width > Screen.PrimaryScreen.Bounds.Width Then ' Réduction proportionnelle Largeur
                                    ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Height, picOriginal, picWallPaper)
                                Else
                                    ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Width, picOriginal, picWallPaper)
                                End If

                                picWallPaper.Image.Save(sWallPaperFile, ImageFormat.Bmp)
                            ElseIf picOriginal.Image.Height > Screen.PrimaryScreen.Bounds.Height Then ' Réduction proportionnelle hauteur
                                ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Height, picOriginal, picWallPaper)

                                picWallPaper.Image.Save(sWallPaperFile, ImageFormat.Bmp)
                            Else
                                picOriginal.Image.Save(sWallPaperFile, ImageFormat.Bmp)
                            End If
                        Case Else
                            Throw New ArgumentException("RESIZEMODE must be 0 or 1")
                    End Select

                    ' SPIF_UPDATEINIFILE stores the setting in the user profile and
                    ' SPIF_SENDWININICHANGE broadcasts the change, so the wallpaper persists and
                    ' takes effect at once.
                    SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, sWallPaperFile, SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE)
                Else
                    MessageBox.Show("""" & sImageFile & """ not found!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
            Finally
                Me.Cursor = Cursors.Default
            End Try
        Else
            MessageBox.Show("Missing arguments [FILENAME RESIZEMODE]", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Fits the source image inside the primary screen with its aspect ratio kept and puts the new
    ''' bitmap in picDest. It starts at full screen height and switches to full screen width if the
    ''' width would overflow. Example: a 4000x2000 image on a 1920x1080 screen gives a ratio of 2.0
    ''' and a width of 2160, which exceeds 1920, so the result is 1920x960.
    ''' </summary>
    Public Sub ThumbnailInFrame(ByVal nM As Byte, ByVal nFS As Integer, ByVal picSource As PictureBox, ByVal picDest As PictureBox)
        Dim b_Thumb As Bitmap
        Dim f_Proportion As Single
        Dim thumbnail_graphics As Graphics = Nothing

        Try
            ' VB's / operator returns a floating-point result even for integer operands, so the
            ' ratio keeps its fraction.
            f_Proportion = picSource.Image.Width / picSource.Image.Height

            nThumbHeight = Screen.PrimaryScreen.Bounds.Height
            nThumbWidth = CInt(nThumbHeight * f_Proportion)
            If (nThumbWidth > Screen.PrimaryScreen.Bounds.Width) Then
                nThumbWidth = Screen.PrimaryScreen.Bounds.Width
                nThumbHeight = CInt(nThumbWidth / f_Proportion)
            End If

            'Bitmap
            b_Thumb = New Bitmap(nThumbWidth, nThumbHeight)

            'graphics
            thumbnail_graphics = Graphics.FromImage(b_Thumb)
            ' The field is cast straight to the enum, so it must hold a defined InterpolationMode
            ' value.
            thumbnail_graphics.InterpolationMode = CType(nInterpolationMode, System.Drawing.Drawing2D.InterpolationMode)

            thumbnail_graphics.DrawImage(picSource.Image, 0, 0, nThumbWidth, nThumbHeight)

            picDest.Image = b_Thumb

            ' picDest now owns the bitmap; clearing the local only drops this reference and does
            ' not dispose it.
            b_Thumb = Nothing
        Catch ex As Exception
            ' On failure picDest.Image is not replaced. The caller's Save then throws, and the
            ' outer Catch shows that too and closes the form.
            MessageBox.Show(ex.Message, "ERROR #2", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            ' Graphics holds a GDI+ handle, so it is released whether or not drawing succeeded.
            If Not thumbnail_graphics Is Nothing Then thumbnail_graphics.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Splits on each tilde, since "~" has no special meaning in a regex; adjacent tildes, or a
    ''' tilde at either end, yield empty entries.
    ''' </summary>
    Private Shared Function ParseLine(ByVal oneLine As String) As String()
        Dim r As New System.Text.RegularExpressions.Regex("~")
        Return r.Split(oneLine)
    End Function

End Class
