' Shows an image fitted and centred in the control, with mouse-wheel zoom and left-drag panning,
' by drawing it into drawRectangle itself. Setting computes the fit scale imageRatio, resets zoom
' to 1, and attaches the wheel handler to the topmost ancestor control; it runs whenever the
' image, parent or size changes. The wheel handler rescales drawRectangle around its centre and
' pulls it back against the borders. The mouse handlers shift it while the zoom is above 1. Paint
' draws the image and outlines each rectangle in test, mapped from image pixels into the current
' view.
Imports System.ComponentModel
''' <summary>
''' ズームが出来るPictureBoxコントロール
''' </summary>
Public Class ZoomPictuerBox
    Inherits PictureBox

    ''' <summary>最大ズーム倍率</summary>
    Private m_MaxZoom As Single = 10
    ''' <summary>画像</summary>
    Private currentImage As Image = Nothing
    ''' <summary>ズーム率</summary>
    Private zoomRate As Double
    ''' <summary>当初の比率</summary>
    Private imageRatio As Double
    ''' <summary>描画領域</summary>
    Private drawRectangle As Rectangle
    ''' <summary>当初描画の左上座標</summary>
    Private xH As Integer = 0
    ''' <summary>
    ''' Margins around the fitted image at zoom 1, from Setting; the drag bounds check adds them
    ''' only when zoomRate is 1.
    ''' </summary>
    Private yH As Integer = 0
    ''' <summary>ドラッグフラグ</summary>
    Private isDrag As Boolean
    ''' <summary>ドラッグ基点</summary>
    Private pointDrag As Point
    ''' <summary>親フォーム(マウスホイール上書き用)</summary>
    Private ownerForm As Control = Nothing
    ''' <summary>
    ''' Rectangles in image pixel coordinates, outlined in red over the image during Paint; Nothing
    ''' or empty draws none.
    ''' </summary>
    Public test As List(Of Rectangle)

    ''' <summary>
    ''' イメージを指定
    ''' </summary>
    Public Shadows Property Image() As Image
        Get
            Return currentImage
        End Get
        Set(ByVal value As Image)
            ' 上書きする場合は破棄
            If currentImage IsNot Nothing Then
                ' The control owns the image it is given: the previous one is disposed on
                ' replacement, so callers must not use it afterwards.
                currentImage.Dispose()
            End If

            currentImage = value
            ' With Nothing assigned, Setting does nothing, and Paint draws nothing because
            ' currentImage is checked first.
            Setting()
        End Set
    End Property

    ''' <summary>
    ''' 最大ズーム倍率を取得または設定します
    ''' </summary>
    <DefaultValue(10), Description("最大ズーム倍率を取得または設定します")>
    Public Property MaxZoom() As Single
        Get
            Return m_MaxZoom
        End Get
        Set(ByVal value As Single)
            ' Zoom never goes below 1, the fitted size, so a maximum under 1 would leave no valid
            ' range.
            If value < 1 Then
                Throw New ArgumentException("1.0以上の値を設定してください。")
            End If
            m_MaxZoom = value
        End Set
    End Property

    ''' <summary>
    ''' マウスが動く時に実行するイベント
    ''' </summary>
    Private Sub ZoomPictuerBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            ' ドラッグ中
            If currentImage Is Nothing Then Return
            If isDrag Then
                Dim moveX As Integer = e.X - pointDrag.X
                Dim moveY As Integer = e.Y - pointDrag.Y
                ' 当たり判定
                If moveX < 0 Then                                       ' マイナス方向
                    ' Movement is all-or-nothing per axis. Dragging left is cancelled if the right
                    ' edge would come inside the control; for example, with Width 200, X -50 and
                    ' width 260, a move of -15 puts the right edge at 195, so moveX becomes 0.
                    If drawRectangle.X + drawRectangle.Width + moveX + If(zoomRate = 1, xH, 0) < Width Then
                        moveX = 0
                    End If
                ElseIf moveX > 0 Then                                   ' プラス方向
                    ' Dragging right is cancelled once the left edge would reach 0 or beyond, so
                    ' no gap opens on the left.
                    If drawRectangle.X + moveX + If(zoomRate = 1, xH, 0) >= 0 Then
                        moveX = 0
                    End If
                End If
                If moveY < 0 Then                                       ' マイナス方向
                    If drawRectangle.Y + drawRectangle.Height + moveY + If(zoomRate = 1, yH, 0) < Height Then
                        moveY = 0
                    End If
                ElseIf moveY > 0 Then                                   ' プラス方向
                    If drawRectangle.Y + moveY + If(zoomRate = 1, yH, 0) >= 0 Then
                        moveY = 0
                    End If
                End If

                ' 移動
                If moveX <> 0 OrElse moveY <> 0 Then
                    SuspendLayout()
                    ' pointDrag is reset only after an accepted move, so a blocked move keeps
                    ' measuring from the last position where the image actually moved.
                    drawRectangle.Offset(moveX, moveY)
                    ' これにより多少ぎこちない動きが改善される可能性あり。
                    pointDrag = e.Location
                    ' 再描画
                    Invalidate()
                    ResumeLayout()
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' マウスが離されたときに実行するイベント
    ''' </summary>
    Private Sub ZoomPictuerBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            ' クリックから離された
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Only the left button ends a drag, matching MouseDown, which only starts one with
                ' the left button.
                isDrag = False
                Cursor = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' マウスが押されたときに実行するイベント
    ''' </summary>
    Private Sub ZoomPictuerBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            ' クリックした
            If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso Not isDrag Then
                ' 等倍より大きいのであればドラッグできる
                If 1 < zoomRate Then
                    isDrag = True
                    Cursor = Cursors.Hand
                    pointDrag = e.Location
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>マウスホィール操作時に実行するイベントを設定します。</summary>
    Private Sub ZoomPictuerBox_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' This handler is attached to the topmost ancestor's MouseWheel event, not this control's,
        ' so it fires for wheel turns anywhere on that root.
        Try
            If currentImage Is Nothing Then Return
            ' 表示されていないのであれば無視する
            If Not Visible OrElse Not Bounds.Contains(Parent.PointToClient(MousePosition)) Then Return

            ' Each wheel notch in either direction changes the zoom by 0.1, however large Delta
            ' is.
            If 0 < e.Delta Then
                zoomRate += 0.1
            Else
                zoomRate -= 0.1
            End If

            ' 範囲外だった場合は範囲外の場合設定する
            If zoomRate < 1 Then
                zoomRate = 1
                ' At a limit the rate is clamped and the method returns without resizing or
                ' repainting.
                Return
            ElseIf m_MaxZoom < zoomRate Then
                zoomRate = m_MaxZoom
                Return
            End If

            ' 中央起点になるべく
            Dim nWidth As Integer = drawRectangle.Width
            Dim nHeight As Integer = drawRectangle.Height

            ' Size is the original image size times the fit ratio times the zoom; for an 800×600
            ' image, ratio 0.5 and zoom 1.2, it is 480×360.
            drawRectangle.Width = CInt(currentImage.Width * imageRatio * zoomRate)
            drawRectangle.Height = CInt(currentImage.Height * imageRatio * zoomRate)

            ' Half the growth is taken off X and Y to keep the centre fixed; growing from 400 to
            ' 480 wide moves X left by 40.
            drawRectangle.X = CInt(drawRectangle.X - ((drawRectangle.Width - nWidth) / 2))
            drawRectangle.Y = CInt(drawRectangle.Y - ((drawRectangle.Height - nHeight) / 2))

            ' Once the image is at least as wide as the control, no gap may show. If the right
            ' edge falls short it is pushed out to the right border: with Width 400, X -10 and
            ' width 400, X becomes 0. A positive left edge snaps to 0.
            If Width <= drawRectangle.Width Then
                ' 大きくなっているときに領域外にみ出ないように
                If drawRectangle.X < 0 Then
                    If drawRectangle.X + drawRectangle.Width < Width Then
                        drawRectangle.X += Width - (drawRectangle.X + drawRectangle.Width)
                    End If
                ElseIf 0 < drawRectangle.X Then
                    drawRectangle.X = 0
                End If
            End If
            If Height <= drawRectangle.Height Then
                If drawRectangle.Y < 0 Then
                    If drawRectangle.Y + drawRectangle.Height < Height Then
                        drawRectangle.Y += Height - (drawRectangle.Y + drawRectangle.Height)
                    End If
                ElseIf 0 < drawRectangle.Y Then
                    drawRectangle.Y = 0
                End If
            End If

            Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 再描画時に実行するイベント
    ''' </summary>
    Private Sub ZoomPictuerBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            If currentImage IsNot Nothing Then
                e.Graphics.DrawImage(currentImage, drawRectangle)
                If test Is Nothing OrElse test.Count = 0 Then Return
                ' Scale from image pixels to screen pixels at the current zoom.
                Dim rate As Double = imageRatio * zoomRate
                Using pen As New Pen(Color.Red, 1)
                    For Each r As Rectangle In test
                        ' Each rectangle is widened by one pixel on every side, then scaled and
                        ' offset. At rate 2 with drawRectangle at (0,0), r = (10,10,5,5) becomes
                        ' (18,18,14,14).
                        e.Graphics.DrawRectangle(pen, New Rectangle( _
                                                 CInt(drawRectangle.X + ((r.Left - 1) * rate)), _
                                                 CInt(drawRectangle.Y + ((r.Top - 1) * rate)), _
                                                 CInt((r.Width + 2) * rate), _
                                                 CInt((r.Height + 2) * rate)))
                    Next
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' 親コントロール変更時に実行するイベント
    ''' </summary>
    ''' <remarks>親コントロールが変更されたときに親フォームのマウスホィールイベントを上書きします。</remarks>
    Private Sub ZoomPictuerBox_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        Try
            If Parent IsNot Nothing Then
                ' Unhooked from the old root and cleared so Setting hooks the wheel handler on the
                ' root of the new parent chain.
                If ownerForm IsNot Nothing Then
                    RemoveHandler ownerForm.MouseWheel, AddressOf ZoomPictuerBox_MouseWheel
                End If
                ownerForm = Nothing
                Setting()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ZoomPictuerBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Setting resets zoom to 1 and recentres, so any resize discards the current zoom and pan.
        Setting()
        Invalidate()
    End Sub

    Private Sub ZoomPictuerBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            If currentImage IsNot Nothing Then
                currentImage.Dispose()
            End If
            currentImage = Nothing
            If ownerForm IsNot Nothing Then
                ' Unhooking stops the root control's wheel event from calling into this disposed
                ' control.
                RemoveHandler ownerForm.MouseWheel, AddressOf ZoomPictuerBox_MouseWheel
            End If
            ownerForm = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 描画位置の初期設定をする（ただし描画するための情報が設定されている場合のみ)
    ''' </summary>
    Private Sub Setting()

        ' In design mode, or with no image, nothing is computed or hooked, and any previous layout
        ' is kept.
        If Not DesignMode AndAlso currentImage IsNot Nothing Then
            If ownerForm Is Nothing AndAlso Parent IsNot Nothing Then
                Dim p As Control = Parent
                ' Climbs the Parent chain to the control with no parent; the wheel handler
                ' attaches there only once, while ownerForm is unset.
                While ownerForm Is Nothing
                    If p.Parent Is Nothing Then
                        ownerForm = p
                    Else
                        p = p.Parent
                    End If
                End While

                AddHandler ownerForm.MouseWheel, AddressOf ZoomPictuerBox_MouseWheel
            End If
            ' 幅が大きいのか高さが大きいほうではなく割合が大きい方を優先する
            If Width / currentImage.Width < Height / currentImage.Height Then
                imageRatio = Width / currentImage.Width
            Else
                imageRatio = Height / currentImage.Height
            End If
            xH = CInt((Width - (currentImage.Width * imageRatio)) / 2)
            yH = CInt((Height - (currentImage.Height * imageRatio)) / 2)
            drawRectangle = New Rectangle(xH, yH, Width - (xH * 2), Height - (yH * 2))
            ' Every layout starts at the fitted size, matching the lower bound the wheel handler
            ' allows.
            zoomRate = 1
            Invalidate()
        End If
    End Sub



End Class
