Option Compare Text

Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class frmCamera

    ''' <summary>
    ''' The capture messages are offsets from WM_USER (&amp;H400).
    ''' </summary>
    Private Const WM_CAP As Short = &H400S
    Private Const WM_CAP_DRIVER_CONNECT As Integer = WM_CAP + 10
    Private Const WM_CAP_DRIVER_DISCONNECT As Integer = WM_CAP + 11
    Private Const WM_CAP_EDIT_COPY As Integer = WM_CAP + 30
    Private Const WM_CAP_SET_PREVIEW As Integer = WM_CAP + 50
    Private Const WM_CAP_SET_PREVIEWRATE As Integer = WM_CAP + 52
    Private Const WM_CAP_SET_SCALE As Integer = WM_CAP + 53
    Private Const WM_CAP_DLG_VIDEOFORMAT As Integer = WM_CAP + 41

    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_VISIBLE As Integer = &H10000000

    'SetWindowPos Flags
    Private Const SWP_NOMOVE As Short = &H2S
    Private Const SWP_NOSIZE As Short = 1
    Private Const SWP_NOZORDER As Short = &H4S
    Private Const HWND_BOTTOM As Short = 1

    ' Current device ID
    Private iDevice As Integer = 0
    Private hHwnd As Integer

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Object) As Integer

    Public Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Public Declare Function DestroyWindow Lib "user32" Alias "DestroyWindow" (ByVal hndw As Integer) As Boolean

    Public Declare Function capCreateCaptureWindowA Lib "avicap32.dll" (ByVal lpszWindowName As String, ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Short, ByVal hWndParent As Integer, ByVal nID As Integer) As Integer

    Public Declare Function capGetDriverDescriptionA Lib "avicap32.dll" (ByVal wDriver As Short, ByVal lpszName As String, ByVal cbName As Integer, ByVal lpszVer As String, ByVal cbVer As Integer) As Boolean

    ''' <summary>
    ''' Creates an avicap preview window as a visible child of picCapture and connects driver
    ''' iDevice to it. If the connection fails, the window is destroyed and btnCam shows "重来", so
    ''' the next click tries again. btnOK is always disabled here because no still has been taken
    ''' yet.
    ''' </summary>
    Private Sub OpenPreviewWindow()
        Dim lHeight As Integer = Me.picCapture.Height
        ' height of video frame
        Dim lWidth As Integer = Me.picCapture.Width
        ' width of video frame
        Me.btnCam.Enabled = False
        ' 先禁用照像按钮，防止用户在窗口创建好之前操作
        ' Create a child window with API call
        hHwnd = capCreateCaptureWindowA(iDevice, WS_VISIBLE Or WS_CHILD, 0, 0, 640, 480, Me.picCapture.Handle.ToInt32(), 0)

        ' Connect the video source in vdx.iDevice to the capture window
        ' This either returns 0 for failure or non-zero on success
        ' Only a non-zero result means the driver connected, so the preview settings are sent only
        ' then.
        If SendMessage(hHwnd, WM_CAP_DRIVER_CONNECT, iDevice, 0) <> 0 Then

            ' Success - send messages to set window preview scale and rate
            ' (don't really understand '-1' or the mysterious '32' but that's what the examples used)
            SendMessage(hHwnd, WM_CAP_SET_SCALE, -1, 0)
            ' The preview rate is in milliseconds per frame: &H20 = 32 ms, about 31 frames a
            ' second.
            SendMessage(hHwnd, WM_CAP_SET_PREVIEWRATE, &H20S, 0)
            SendMessage(hHwnd, WM_CAP_SET_PREVIEW, -1, 0)

            ' Set Windows positioning (async)
            SetWindowPos(hHwnd, HWND_BOTTOM, 0, 0, Me.picCapture.Width, Me.picCapture.Height, SWP_NOMOVE Or SWP_NOZORDER)

            ' The caption of btnCam also holds the dialog's state. "照相" means a live preview is
            ' connected and a click takes a photo; any other text makes the click reopen the
            ' preview.
            Me.btnCam.Text = "照相"
            Me.btnProperty.Enabled = True
        Else
            DestroyWindow(hHwnd)
            Me.btnCam.Text = "重来"
            Me.btnProperty.Enabled = False
        End If
        Me.btnOK.Enabled = False
        Me.btnCam.Enabled = True

    End Sub

    ''' <summary>
    ''' The caption is set to "重来" here so that the next btnCam click reopens the preview instead of
    ''' copying a frame.
    ''' </summary>
    Private Sub ClosePreviewWindow()
        Me.btnCam.Text = "重来"
        Me.btnProperty.Enabled = False
        ' Just disconnect the window from vdx.hWndPreview data source advertised

        SendMessage(hHwnd, WM_CAP_DRIVER_DISCONNECT, iDevice, 0)
        DestroyWindow(hHwnd)
    End Sub

    ''' <summary>
    ''' Releases the capture driver whenever the dialog closes, including after OK.
    ''' </summary>
    Private Sub frmCamera_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ClosePreviewWindow()
    End Sub

    Private Sub frmCamera_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        OpenPreviewWindow()
    End Sub

    ''' <summary>
    ''' The frame comes through the clipboard, which replaces what the user had there. If the
    ''' clipboard holds no bitmap afterwards, nothing changes and the preview stays live.
    ''' </summary>
    Private Sub btnCam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCam.Click
        If Me.btnCam.Text = "照相" Then
            ' Copy source image to clipboard
            SendMessage(Me.hHwnd, WM_CAP_EDIT_COPY, 0, 0)
            ' paste clipboard into picturebox _
            '  (optionally process image here)
            Dim data As System.Windows.Forms.IDataObject
            data = System.Windows.Forms.Clipboard.GetDataObject
            If data.GetDataPresent(GetType(System.Drawing.Bitmap)) Then
                Dim bmap As System.Drawing.Image = CType(data.GetData(GetType(System.Drawing.Bitmap)), _
                           System.Drawing.Image)
                ' close the preview window
                ClosePreviewWindow()

                ' The visible capture window is destroyed first, so it no longer covers the still
                ' shown in picCapture.
                Me.picCapture.Image = bmap
                ' OK is only enabled once a still is shown. OpenPreviewWindow disables it again.
                Me.btnOK.Enabled = True
            End If
        Else
            OpenPreviewWindow()
        End If

    End Sub

    ''' <summary>
    ''' The photo stays in picCapture.Image, which is public.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' close the preview window
        ClosePreviewWindow()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProperty.Click
        ' Opens the driver's own video format dialog. btnProperty is only enabled while a driver
        ' is connected.
        SendMessage(Me.hHwnd, WM_CAP_DLG_VIDEOFORMAT, 0, 0)
    End Sub
End Class
