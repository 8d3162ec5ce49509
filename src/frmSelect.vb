''' <summary>
''' Lets the user drag a fixed-size crop frame over an image and save the framed area as a JPEG.
''' loadImage must be called first: it sets the bitmap, centres the frame and sizes it from a "WxH"
''' string. The mouse handlers move the frame centre, and pic_Paint shades everything outside the
''' frame. Enter or a double click crops, saves and closes, while Escape closes without saving.
''' </summary>
Public Class frmSelect

    Private _bDragging As Boolean = False
    Private _bmp As Bitmap
    ''' <summary>
    ''' Centre of the crop frame in picture-box coordinates. These equal bitmap pixels because the
    ''' bitmap is painted unscaled at the origin.
    ''' </summary>
    Private _Cursor As Point
    Private _xHalfSize As Integer = 240
    Private _yHalfSize As Integer = 320
    Private _sSaveJPG As String = ""

    Public Sub loadImage(ByVal sFile As String, ByVal sSaveSelectionAs As String, ByVal sRes As String)

        _bmp = New Bitmap(sFile)
        ' Halving gives a Double that is rounded on assignment to an integer field, to the even
        ' neighbour on a .5: width 1001 gives 500, and width 1003 gives 502.
        _Cursor.X = _bmp.Width / 2
        _Cursor.Y = _bmp.Height / 2
        ' For example, sRes "640x480" gives half sizes 320 and 240, so the saved JPEG is 640 by
        ' 480.
        _xHalfSize = pelritoUtils.getCSVFieldI(0, sRes, "x") / 2
        _yHalfSize = pelritoUtils.getCSVFieldI(1, sRes, "x") / 2

        ' Deleting any earlier output first means no stale file remains when the form is closed
        ' with Escape.
        pelritoUtils.DeleteFile(sSaveSelectionAs)
        _sSaveJPG = sSaveSelectionAs

    End Sub

    Private Sub CleanFormClose()
        If (_bmp IsNot Nothing) Then
            _bmp.Dispose()
            _bmp = Nothing
        End If
        Me.Close()
    End Sub
    Private Sub SaveAndExit()
        Dim b As Bitmap = New Bitmap(_xHalfSize * 2, _yHalfSize * 2)
        Dim g As Graphics = Graphics.FromImage(b)
        ' Copies the source area centred on the frame centre onto the new bitmap pixel for pixel,
        ' without scaling.
        g.DrawImage(_bmp, _
                    New Rectangle(0, 0, _xHalfSize * 2, _yHalfSize * 2), _
                     New Rectangle(_Cursor.X - _xHalfSize, _Cursor.Y - _yHalfSize, _xHalfSize * 2, _yHalfSize * 2), _
                     GraphicsUnit.Pixel)
        g.Dispose()
        ' Written through a file stream: a path handed to GDI+ gets no MONO_IOMAP mapping.
        Using oJPG As IO.Stream = IO.File.Create(_sSaveJPG)
            b.Save(oJPG, Imaging.ImageFormat.Jpeg)
        End Using
        b.Dispose()

        CleanFormClose()
    End Sub

    Private Sub frmSelect_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyChar codes 27 and 13 match the Keys.Escape and Keys.Enter values.
        If (Asc(e.KeyChar) = Keys.Escape) Then
            CleanFormClose()
        End If
        If (Asc(e.KeyChar) = Keys.Enter) Then
            SaveAndExit()
        End If
    End Sub

    Private Sub frmSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub pic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic.Click
    End Sub

    Private Sub pic_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic.DoubleClick
        SaveAndExit()
    End Sub
    Private Sub pic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseDown
        _bDragging = True
        _Cursor = New Point(e.X, e.Y)
        pic.Refresh()
    End Sub

    Private Sub pic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseMove
        If (_bDragging) Then
            _Cursor = New Point(e.X, e.Y)
            pic.Refresh()
        End If
    End Sub

    Private Sub pic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseUp
        _bDragging = False
    End Sub

    Private Sub FillOutSideRectangle(ByVal g As Graphics, ByVal myRect As Rectangle)
        ' An alpha of 128 darkens the area outside the frame by half while leaving it visible.
        Dim brush As SolidBrush = New SolidBrush(Color.FromArgb(128, 32, 32, 32))
        ' The left and right strips span the full height, while the top and bottom strips span
        ' only the frame width, so the four never overlap. Sizes past the bitmap edge simply fall
        ' outside the drawing surface.
        g.FillRectangle(brush, New Rectangle(0, 0, myRect.Left, _bmp.Height))
        g.FillRectangle(brush, New Rectangle(myRect.Left + myRect.Width, 0, _bmp.Width, _bmp.Height))
        g.FillRectangle(brush, New Rectangle(myRect.Left, 0, myRect.Width, myRect.Top))
        g.FillRectangle(brush, New Rectangle(myRect.Left, myRect.Top + myRect.Height, myRect.Width, _bmp.Height))
        brush.Dispose()

    End Sub
    Private Sub pic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        Dim g As Graphics = e.Graphics
        If (_bmp IsNot Nothing) Then
            g.DrawImage(_bmp, New Point(0, 0))

        End If

        FillOutSideRectangle(g, New Rectangle(_Cursor.X - _xHalfSize, _Cursor.Y - _yHalfSize, _xHalfSize * 2, _yHalfSize * 2))
    End Sub
End Class
