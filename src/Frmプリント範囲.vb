'***********************************************************************************
'　プリント範囲指定画面：入力項目、ヘッダー、ファンクションキー。処理は呼び出し元がイベントで行う
'***********************************************************************************
Public Class Frmプリント範囲
    Inherits Form

    ''' <summary>
    ''' The form does no processing itself: the owner handles these events, and their integer
    ''' argument is a field Tag or a radio or check item number.
    ''' </summary>
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public mstr画面定義_File As String
    ''' <summary>
    ''' The caller must fill these arrays before the form loads: Load and sub初期値_Set read items 1 to
    ''' 11, radio groups 1 to 3 and check groups 1 to 2.
    ''' </summary>
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    Public mblnChk_Cancel As Boolean
    ''' <summary>
    ''' Updated by every call to Fnc入力チェック, so the owner can read it in its Out handler.
    ''' </summary>
    Public mblnERR_On As Boolean              '入力エラーあり
    Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
    Public gobjCommDB As CommDB
    ''' <summary>
    ''' Indexed by key number 1 to 12; a False entry both disables the panel button and makes the
    ''' key itself do nothing.
    ''' </summary>
    Public Fkey(24) As Boolean

    Public CntHP As New CntHP
    Public WithEvents CntFP As New CntFP
    Public gFrmステータス選択 As New Frmステータス選択

    Public txt店舗From As New NnsTextBox.NnsTextBox
    Public txt日付From As New NnsTextBox.NnsTextBox
    Public txt日付To As New NnsTextBox.NnsTextBox
    Public txt旅行From As New NnsTextBox.NnsTextBox
    Public txt旅行To As New NnsTextBox.NnsTextBox
    Public txt手配From As New NnsTextBox.NnsTextBox
    Public txt手配To As New NnsTextBox.NnsTextBox
    Dim btnステータス As New Button

    Public rbn1_1 As New RadioButton, rbn1_2 As New RadioButton, rbn1_3 As New RadioButton, rbn1_4 As New RadioButton, rbn1_5 As New RadioButton, rbn1_6 As New RadioButton, rbn1_7 As New RadioButton, rbn1_8 As New RadioButton
    Public rbn2_1 As New RadioButton, rbn2_2 As New RadioButton, rbn2_3 As New RadioButton, rbn2_4 As New RadioButton, rbn2_5 As New RadioButton, rbn2_6 As New RadioButton, rbn2_7 As New RadioButton, rbn2_8 As New RadioButton
    Public rbn3_1 As New RadioButton, rbn3_2 As New RadioButton, rbn3_3 As New RadioButton, rbn3_4 As New RadioButton, rbn3_5 As New RadioButton, rbn3_6 As New RadioButton, rbn3_7 As New RadioButton, rbn3_8 As New RadioButton
    ''' <summary>
    ''' Row 0 and column 0 are padding so mrbn(group, item) uses the same 1-based numbers as the
    ''' control names; field initialisers run in order, so the radio buttons already exist when this
    ''' array is built.
    ''' </summary>
    Dim mrbn(,) As RadioButton = {{Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}, {Nothing, rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8}, {Nothing, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8}, {Nothing, rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8}}
    Public chk1_1 As New CheckBox, chk1_2 As New CheckBox, chk1_3 As New CheckBox, chk1_4 As New CheckBox, chk1_5 As New CheckBox, chk1_6 As New CheckBox, chk1_7 As New CheckBox, chk1_8 As New CheckBox
    Public chk2_1 As New CheckBox, chk2_2 As New CheckBox, chk2_3 As New CheckBox, chk2_4 As New CheckBox, chk2_5 As New CheckBox, chk2_6 As New CheckBox, chk2_7 As New CheckBox, chk2_8 As New CheckBox
    Dim mchk(,) As CheckBox = {{Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}, {Nothing, chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8}, {Nothing, chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8}}
    '項目番号ごとの入力ボックス(無い項目は Nothing)
    Dim mtxtFrom(11) As NnsTextBox.NnsTextBox
    Dim mtxtTo(11) As NnsTextBox.NnsTextBox

    Public Sub New()
        Dim intG As Integer
        Dim intI As Integer

        Me.ClientSize = New Size(980, 560)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)

        ' Only items 1, 3, 4 and 10 have input boxes, and only 3, 4 and 10 have an upper bound;
        ' every other index stays Nothing and is skipped throughout.
        mtxtFrom(1) = txt店舗From
        mtxtFrom(3) = txt日付From
        mtxtTo(3) = txt日付To
        mtxtFrom(4) = txt旅行From
        mtxtTo(4) = txt旅行To
        mtxtFrom(10) = txt手配From
        mtxtTo(10) = txt手配To

        For intI = 1 To 11
            ' Tags encode side and item: From boxes get 100 + item and To boxes 200 + item, so
            ' txt日付To reports 203. Nothing entries are skipped inside subTxt_Handler.
            subTxt_Handler(mtxtFrom(intI), 100 + intI)
            subTxt_Handler(mtxtTo(intI), 200 + intI)
        Next
        For intG = 1 To 3
            For intI = 1 To 8
                AddHandler mrbn(intG, intI).CheckedChanged, AddressOf subRbn_Changed
            Next
        Next
        For intG = 1 To 2
            For intI = 1 To 8
                AddHandler mchk(intG, intI).CheckedChanged, AddressOf subChk_Changed
            Next
        Next
        AddHandler btnステータス.Click, AddressOf btnステータス_Click
    End Sub
    Private Sub subTxt_Handler(ByVal txtBox As NnsTextBox.NnsTextBox, ByVal intE As Integer)
        If txtBox Is Nothing Then
            Exit Sub
        End If
        txtBox.Tag = intE
        AddHandler txtBox.Enter, AddressOf subTxt_Enter
        AddHandler txtBox.Leave, AddressOf subTxt_Leave
        AddHandler txtBox.TextChanged, AddressOf subTxt_TextChanged
        AddHandler txtBox.KeyDown, AddressOf subTxt_KeyDown
    End Sub
    '**********************************************************************************
    '　機能：画面定義(gudt項目Data)から入力項目を並べる
    '**********************************************************************************
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim intI As Integer
        Dim lblName As Label
        Dim lblKara As Label

        For intI = 1 To 11
            With gudt項目Data(intI)
                ' A name label is drawn for a flag 1 item that has a box, or for a flag 10 item,
                ' which is the status button; it is right-aligned in the 195 px just left of
                ' mintPosX.
                If (.mintFlag = 1 AndAlso mtxtFrom(intI) IsNot Nothing) OrElse .mintFlag = 10 Then
                    lblName = New Label
                    lblName.Text = Trim(.mstrName)
                    lblName.TextAlign = ContentAlignment.MiddleRight
                    lblName.SetBounds(.mintPosX - 200, .mintPosY, 195, 22)
                    Me.Controls.Add(lblName)
                End If
                If .mintFlag = 10 Then
                    btnステータス.Text = "選択..."
                    btnステータス.SetBounds(.mintPosX, .mintPosY, 100, 24)
                    btnステータス.TabIndex = .mintIndex * 2
                    Me.Controls.Add(btnステータス)
                End If
                If .mintFlag = 1 AndAlso mtxtFrom(intI) IsNot Nothing Then
                    ' Tab indexes are mintIndex * 2 for the From box and mintIndex * 2 + 1 for its
                    ' To box, so each pair stays together in tab order.
                    subTxt_Place(mtxtFrom(intI), intI, .mintPosX, .mintIndex * 2)
                    ' The tilde label and the To box are placed from the From box's right edge, so
                    ' they follow whatever width subTxt_Place gave it.
                    If .mintToTxtFlag = 1 AndAlso mtxtTo(intI) IsNot Nothing Then
                        lblKara = New Label
                        lblKara.Text = "～"
                        lblKara.SetBounds(mtxtFrom(intI).Right + 5, .mintPosY, 20, 22)
                        Me.Controls.Add(lblKara)
                        subTxt_Place(mtxtTo(intI), intI, lblKara.Right + 5, .mintIndex * 2 + 1)
                    End If
                End If
            End With
        Next

        ' Statuses must be read before sub初期値_Set, because it resets their selection using the
        ' count read here.
        gFrmステータス選択.subStatus_Read(gobjCommDB, mcnnMate)
        sub初期値_Set()
    End Sub
    Private Sub subTxt_Place(ByVal txtBox As NnsTextBox.NnsTextBox, ByVal intI As Integer, ByVal intX As Integer, ByVal intTab As Integer)
        txtBox.MaxLength = gudt項目Data(intI).mintNnsMaxByte
        ' Width grows with the maximum length at 9 px per byte plus 12, so an 8-byte field is 84
        ' px wide.
        txtBox.SetBounds(intX, gudt項目Data(intI).mintPosY, gudt項目Data(intI).mintNnsMaxByte * 9 + 12, 22)
        txtBox.TabIndex = intTab
        Me.Controls.Add(txtBox)
    End Sub
    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Raised after the form is first displayed, so the owner can run its start-up work with
        ' the form visible.
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub
    '**********************************************************************************
    '　機能：入力を初めの値に戻す
    '**********************************************************************************
    Private Sub sub初期値_Set()
        Dim intI As Integer

        For intI = 1 To 11
            With gudt項目Data(intI)
                If mtxtFrom(intI) IsNot Nothing Then
                    ' Setting Text raises TextChanged, so the owner receives Txtchg events for
                    ' each field during a reset.
                    mtxtFrom(intI).Text = FncInit_Text(intI, .mlngInitFrom)
                End If
                If mtxtTo(intI) IsNot Nothing Then
                    mtxtTo(intI).Text = FncInit_Text(intI, .mlngInitTo)
                End If
            End With
        Next
        For intI = 1 To 3
            ' Only the first button of each radio group and the first box of each check group are
            ' set from the data; other items keep their state.
            mrbn(intI, 1).Checked = gudtラジオボックス項目Data(intI).mblnchkNm1_Chk
        Next
        For intI = 1 To 2
            mchk(intI, 1).Checked = gudtチェックボックス項目Data(intI).mblnchkNm1_Chk
        Next
        ' Every status goes back to selected as part of the reset.
        gFrmステータス選択.subStatus_AllSel()
    End Sub
    Private Function FncInit_Text(ByVal intI As Integer, ByVal lngValue As Long) As String
        If gudt項目Data(intI).mintKey = 1 Then
            ' The mask only inserts slashes between the digits, e.g. 12345678 becomes 1234/56/78,
            ' so the stored value must be an 8-digit yyyyMMdd number.
            Return Format(lngValue, "0000/00/00")
        End If
        Return CStr(lngValue)
    End Function
    '**********************************************************************************
    '　機能：入力チェック。最初の誤りの項目の Memo1 をメッセージに出し mblnERR_On を立てる
    '**********************************************************************************
    Public Function Fnc入力チェック() As Boolean
        Dim intI As Integer
        Dim lngFrom As Long
        Dim lngTo As Long

        For intI = 1 To 11
            With gudt項目Data(intI)
                If .mintFlag = 1 AndAlso mtxtFrom(intI) IsNot Nothing Then
                    ' When there is no To box the upper bound stays Long.MaxValue, so the From >
                    ' To test can never fail for that item.
                    lngTo = Long.MaxValue
                    If FncValue_Get(intI, mtxtFrom(intI).Text, lngFrom) = False OrElse _
                       (.mintToTxtFlag = 1 AndAlso FncValue_Get(intI, mtxtTo(intI).Text, lngTo) = False) OrElse _
                       lngFrom > lngTo Then
                        ' Stops at the first failing item, shows its Memo1 text on the function
                        ' panel and leaves later items unchecked.
                        mblnERR_On = True
                        CntFP.mcntFPstrMsg = Trim(.mstrMemo1)
                        CntFP.cntsubFP_Disp(5)
                        Return False
                    End If
                End If
            End With
        Next
        ' Success clears both the flag and any message left by an earlier failure.
        mblnERR_On = False
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        Return True
    End Function
    '**********************************************************************************
    '　機能：入力値。日付(Key 1)は yyyy/MM/dd か yyyyMMdd の日付、他は整数
    '**********************************************************************************
    Private Function FncValue_Get(ByVal intI As Integer, ByVal strText As String, ByRef lngValue As Long) As Boolean
        Dim dteDate As Date

        If gudt項目Data(intI).mintKey = 1 Then
            ' Both accepted forms yield the same yyyyMMdd number, so date ranges compare in
            ' calendar order; impossible days fail the parse.
            If Date.TryParseExact(strText, New String() {"yyyy/MM/dd", "yyyyMMdd"}, _
                    Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dteDate) = False Then
                Return False
            End If
            lngValue = CLng(Format(dteDate, "yyyyMMdd"))
            Return True
        End If
        ' The pattern rejects empty text, signs, spaces and separators, and TryParse then rejects
        ' digit strings beyond the Long range.
        Return System.Text.RegularExpressions.Regex.IsMatch(strText, "^[0-9]+$") AndAlso Long.TryParse(strText, lngValue)
    End Function
    '**********************************************************************************
    '　機能：使えるファンクションキー(Fkey が True のもの)
    '**********************************************************************************
    Public Sub subFkey_Function()
        Dim intI As Integer

        For intI = 1 To 12
            ' Enabling a button only affects mouse clicks; key presses go through the same Fkey
            ' check in subFkey_Go.
            CntFP.mbtnFunc(intI).Enabled = Fkey(intI)
        Next
    End Sub
    '**********************************************************************************
    '　機能：ファンクションキー。F3 は中止、他は入力チェックの後 Out
    '**********************************************************************************
    Public Sub subFkey_Go(ByVal intKey As Integer)
        If Fkey(intKey) = False Then
            Exit Sub
        End If
        ' F3 resets every input, selection and message instead of validating, then tells the owner
        ' to redraw.
        If intKey = 3 Then
            mblnChk_Cancel = True
            sub初期値_Set()
            mblnERR_On = False
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_Disp_New_Go()
            Exit Sub
        End If
        ' The check result is not returned here; the owner reads mblnERR_On in its Out handler,
        ' which is raised whether or not the input passed.
        Fnc入力チェック()
        RaiseEvent Frmプリント範囲_Out(intKey)
    End Sub
    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview lets the form catch function keys before the focused box does; F1 to F12 are
        ' consecutive Keys values, so F5 - F1 + 1 gives 5, the same number a panel click reports.
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            e.Handled = True
            subFkey_Go(e.KeyCode - Keys.F1 + 1)
        End If
    End Sub
    Private Sub CntFP_cntFP_Click(ByVal intKey As Integer) Handles CntFP.cntFP_Click
        subFkey_Go(intKey)
    End Sub
    Private Sub btnステータス_Click(ByVal sender As Object, ByVal e As EventArgs)
        gFrmステータス選択.subStatus_Select(Me)
    End Sub
    Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Got(CType(sender, Control).Tag)
    End Sub
    Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' Each time a box loses focus the whole form is validated, so the message shown may belong
        ' to a different item.
        Fnc入力チェック()
        RaiseEvent Frmプリント範囲_Lost(CType(sender, Control).Tag)
    End Sub
    Private Sub subTxt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CType(sender, Control).Tag)
    End Sub
    Private Sub subTxt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key stops Enter reaching the box; after TxtIn, focus moves to the
            ' next tab stop and wraps to the first after the last.
            e.SuppressKeyPress = True
            RaiseEvent Frmプリント範囲_TxtIn(CType(sender, Control).Tag)
            Me.SelectNextControl(CType(sender, Control), True, True, False, True)
        End If
    End Sub
    Private Sub subRbn_Changed(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag is read as group * 10 + item, e.g. Tag 23 raises Rbn2Chg with 3. CheckedChanged
        ' fires both for the button being unchecked and for the one being checked.
        Dim intNo As Integer = CType(sender, Control).Tag Mod 10
        Select Case CType(sender, Control).Tag \ 10
            Case 1
                RaiseEvent Frmプリント範囲_Rbn1Chg(intNo)
            Case 2
                RaiseEvent Frmプリント範囲_Rbn2Chg(intNo)
            Case 3
                RaiseEvent Frmプリント範囲_Rbn3Chg(intNo)
        End Select
    End Sub
    Private Sub subChk_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim intNo As Integer = CType(sender, Control).Tag Mod 10
        ' Any tens digit other than 1 is treated as the second check group.
        If CType(sender, Control).Tag \ 10 = 1 Then
            RaiseEvent Frmプリント範囲_Chk1Chg(intNo)
        Else
            RaiseEvent Frmプリント範囲_Chk2chg(intNo)
        End If
    End Sub

    '**********************************************************************************
    '　機能：名称取得(旅行会社：名称・支店・電話)
    '**********************************************************************************
    Public Function FncRyokou_NST_Get(ByVal lngCD As Long, ByRef strNM As String, ByRef strSITEN As String, ByRef strTEL As String) As Boolean
        Return FncNST_Get("RYOKOU", lngCD, strNM, strSITEN, strTEL)
    End Function
    '**********************************************************************************
    '　機能：名称取得(手配会社：名称・支店・電話)
    '**********************************************************************************
    Public Function FncTehai_NST_Get(ByVal lngCD As Long, ByRef strNM As String, ByRef strSITEN As String, ByRef strTEL As String) As Boolean
        Return FncNST_Get("TEHAI", lngCD, strNM, strSITEN, strTEL)
    End Function
    Private Function FncNST_Get(ByVal strTable As String, ByVal lngCD As Long, ByRef strNM As String, ByRef strSITEN As String, ByRef strTEL As String) As Boolean
        ' Columns come back in the order listed, so objRow(0), (1) and (2) map to strNM, strSITEN
        ' and strTEL.
        Dim objRow() As Object = gFncMaster_Row_Get(mcnnMate, "NM, SITEN_NM, TEL", strTable, lngCD)
        ' When no row is found the ByRef outputs are left untouched, so callers should clear them
        ' first if they need empty values.
        If objRow Is Nothing Then
            Return False
        End If
        strNM = objRow(0)
        strSITEN = objRow(1)
        strTEL = objRow(2)
        Return True
    End Function
    '**********************************************************************************
    '　機能：名称取得(添乗員：名称・電話)
    '**********************************************************************************
    Public Function FncTenjyo_NT_Get(ByVal lngCD As Long, ByRef strNM As String, ByRef strTEL As String) As Boolean
        Dim objRow() As Object = gFncMaster_Row_Get(mcnnMate, "NM, TEL", "TENJYO", lngCD)
        If objRow Is Nothing Then
            Return False
        End If
        strNM = objRow(0)
        strTEL = objRow(1)
        Return True
    End Function
    '**********************************************************************************
    '　機能：料理名
    '**********************************************************************************
    Public Function FncRyouri_Nm_Get(ByVal lngCD As Long) As String
        ' Each name lookup passes its own table name to gFncMaster_NM_Get on this form's
        ' connection.
        Return gFncMaster_NM_Get(mcnnMate, "RYOURI", lngCD)
    End Function
    '**********************************************************************************
    '　機能：担当者名
    '**********************************************************************************
    Public Function fncTanto_Nm_Get(ByVal lngCD As Long) As String
        Return gFncMaster_NM_Get(mcnnMate, "TANTO", lngCD)
    End Function
End Class
