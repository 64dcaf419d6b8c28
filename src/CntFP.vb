'***********************************************************************************
'　ファンクションキー表示パネル：ボタン12個、メッセージ、進行バー
'***********************************************************************************
Public Class CntFP
    Inherits Panel

    ''' <summary>
    ''' Indexed by function key number; cntsubFP_Disp reads only 1 to 12, so index 0 and 13 to 24
    ''' hold values the display never uses.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Integer
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    Public mcntFPintPbar(1) As Integer       '(0):最大 (1):現在

    'ボタン n が押された(キー n と同じ)
    Public Event cntFP_Click(ByVal intKey As Integer)

    ''' <summary>
    ''' Element 0 is never created; buttons live at 1 to 12 so the array index equals the key
    ''' number.
    ''' </summary>
    Public mbtnFunc(12) As Button
    Dim lblMsg As New Label
    Dim pbrBar As New ProgressBar

    Public Sub New()
        Dim intI As Integer

        Me.Dock = DockStyle.Bottom
        Me.Height = 80
        lblMsg.SetBounds(10, 5, 700, 20)
        lblMsg.ForeColor = Color.Red
        pbrBar.SetBounds(720, 5, 250, 18)
        Me.Controls.Add(lblMsg)
        Me.Controls.Add(pbrBar)
        For intI = 1 To 12
            mbtnFunc(intI) = New Button
            ' Buttons sit 80 px apart: button 12 starts at 10 + 11 * 80 = 890 and ends at 966,
            ' inside the 980 px client width of Frmプリント範囲.
            mbtnFunc(intI).SetBounds(10 + (intI - 1) * 80, 30, 76, 44)
            ' The Tag carries the key number so one shared handler can report which button was
            ' pressed.
            mbtnFunc(intI).Tag = intI
            mbtnFunc(intI).TabStop = False
            AddHandler mbtnFunc(intI).Click, AddressOf subFunc_Click
            Me.Controls.Add(mbtnFunc(intI))
        Next
    End Sub
    Private Sub subFunc_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent cntFP_Click(CInt(CType(sender, Button).Tag))
    End Sub
    '**********************************************************************************
    '　機能：初期化
    '**********************************************************************************
    Public Sub mcntFP_Init()
        ' ReDim without Preserve resets every entry to its default; the controls keep showing the
        ' old texts and colours until cntsubFP_Disp is called.
        ReDim mcntFPintF_FUNC(24)
        ReDim mcntFPstrL_NAME(24)
        ReDim mcntFPstrB_NAME(24)
        ReDim mcntFPcolBColor(24)
        ReDim mcntFPcolFColor(24)
        ReDim mcntFPintPbar(1)
        mcntFPstrMsg = ""
    End Sub
    '**********************************************************************************
    '　機能：表示　1:ボタン 5:メッセージ 6:進行バー
    '**********************************************************************************
    Public Sub cntsubFP_Disp(ByVal intKBN As Integer)
        Dim intI As Integer

        Select Case intKBN
            Case 1
                For intI = 1 To 12
                    mbtnFunc(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                    mbtnFunc(intI).BackColor = mcntFPcolBColor(intI)
                    mbtnFunc(intI).ForeColor = mcntFPcolFColor(intI)
                Next
            Case 5
                lblMsg.Text = mcntFPstrMsg
            Case 6
                ' A maximum of zero or less hides the bar. Maximum is set before Value because
                ' ProgressBar rejects a value outside its range, so mcntFPintPbar(1) must lie
                ' between 0 and mcntFPintPbar(0).
                pbrBar.Visible = mcntFPintPbar(0) > 0
                If pbrBar.Visible Then
                    pbrBar.Maximum = mcntFPintPbar(0)
                    pbrBar.Value = mcntFPintPbar(1)
                End If
        End Select
    End Sub
End Class
