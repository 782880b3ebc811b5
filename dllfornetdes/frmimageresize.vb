''' <summary>
''' Loads an image file, named by the constructor argument, from the application directory and shows
''' it in picBox. Keyboard zoom works only while the pointer is over picBox or Panel1, which mousePB
''' tracks through their enter and leave handlers. Ctrl+Add shows a copy at twice the original size,
''' and Ctrl+Subtract shows a copy at the original size. Every copy is built from imgOriginal, so
''' repeated zooms never compound. Replaced copies are disposed when swapped out, and the original
''' is disposed when the form closes.
''' </summary>
Public Class frmimageresize
    Dim strtemptext As String
    Dim imgOriginal As Image
    Dim mousePB As Boolean

    Public Sub New(ByVal strtmptext As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.strtemptext = strtmptext

    End Sub

    Private Function PictureBoxZoom(ByVal img As Image, ByVal size As Size) As Image
        ' The Size values act as multipliers, so a 300x200 image with Size(2,2) becomes a 600x400
        ' bitmap; the Bitmap constructor does the resampling.
        Dim bm As New Bitmap(img, Convert.ToInt32((img.Width * size.Width)), Convert.ToInt32((img.Height * size.Height)))
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gr.Dispose()
        Return bm
    End Function

    Private Sub frmimageresize_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Requires the pointer to be over the picture, and Control must be the only modifier held;
        ' Keys.Add and Keys.Subtract are the numeric keypad plus and minus keys.
        If (mousePB) AndAlso (e.KeyCode = Keys.Add) And e.Modifiers = Keys.Control Then
            picBox.BackgroundImageLayout = ImageLayout.Stretch
            Dim oldZoomIn As Image = picBox.Image
            picBox.Image = PictureBoxZoom(imgOriginal, New Size(2, 2))
            ' Only a scaled copy is disposed, because imgOriginal must stay alive as the source
            ' for every later zoom.
            If oldZoomIn IsNot Nothing AndAlso oldZoomIn IsNot imgOriginal Then oldZoomIn.Dispose()
            Return
        ElseIf (mousePB) AndAlso (e.KeyCode = Keys.Subtract) And e.Modifiers = Keys.Control Then
            ' AutoSize lets picBox shrink back to the size of the image.
            picBox.SizeMode = PictureBoxSizeMode.AutoSize
            picBox.BackgroundImageLayout = ImageLayout.None
            Dim oldReset As Image = picBox.Image
            picBox.Image = PictureBoxZoom(imgOriginal, New Size(1, 1))
            If oldReset IsNot Nothing AndAlso oldReset IsNot imgOriginal Then oldReset.Dispose()
            Return
        End If
    End Sub

    Private Sub frmimageresize_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Image.FromFile keeps the file locked until imgOriginal is disposed on close.
        imgOriginal = Image.FromFile(My.Application.Info.DirectoryPath & "/" & strtemptext)
        picBox.Image = imgOriginal
        mousePB = False
        ' KeyPreview sends key presses to the form's KeyDown even when a child control has focus.
        Me.KeyPreview = True
    End Sub
    Private Sub picBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBox.DoubleClick
        Me.Close()
    End Sub
    Private Sub picBox_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBox.MouseEnter
        mousePB = True
    End Sub
    Private Sub picBox_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBox.MouseLeave
        mousePB = False
    End Sub

    Private Sub Panel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        mousePB = True
    End Sub

    Private Sub Panel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseLeave
        mousePB = False
    End Sub

    Private Sub frmimageresize_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim shown As Image = picBox.Image
        ' Detaching the image first keeps picBox from painting an image that has already been
        ' disposed.
        picBox.Image = Nothing
        If shown IsNot Nothing AndAlso shown IsNot imgOriginal Then shown.Dispose()
        If imgOriginal IsNot Nothing Then
            imgOriginal.Dispose()
            imgOriginal = Nothing
        End If
    End Sub
   
End Class
