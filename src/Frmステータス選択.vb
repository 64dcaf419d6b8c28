'***********************************************************************************
'　ステータス選択：SNAME MAIN 505 のステータスから、対象にするものを選ぶ
'***********************************************************************************
Public Class Frmステータス選択
    Inherits Form

    ''' <summary>
    ''' One entry per status row: its SUB code and whether it is currently selected.
    ''' </summary>
    Public Structure udtStatus
        Public intCd As Integer
        Public blnSEL As Boolean
    End Structure

    ''' <summary>
    ''' Count of statuses read; both arrays use indexes 0 to mintStatus_Max - 1, matching the order
    ''' of the list box items.
    ''' </summary>
    Public mintStatus_Max As Integer
    Public mudtStatus_SET() As udtStatus

    Dim mstrStatus_NM() As String
    Dim clbStatus As New CheckedListBox
    Dim btnOK As New Button
    Dim btnCancel As New Button

    Public Sub New()
        Me.Text = "ステータス選択"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 320)
        clbStatus.SetBounds(10, 10, 280, 260)
        clbStatus.CheckOnClick = True
        btnOK.SetBounds(110, 280, 85, 30)
        btnOK.Text = "ＯＫ"
        btnOK.DialogResult = DialogResult.OK
        btnCancel.SetBounds(205, 280, 85, 30)
        btnCancel.Text = "キャンセル"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {clbStatus, btnOK, btnCancel})
    End Sub
    '**********************************************************************************
    '　機能：ステータスを SUB 順に読み、全て選択にする
    '**********************************************************************************
    Public Sub subStatus_Read(ByVal objCommDB As CommDB, ByVal cnnMate As Oracle.DataAccess.Client.OracleConnection)
        ' The company comes from gintIni会社; NVL turns a null name into a space so item text is
        ' never built from DBNull. A query error yields an empty table and therefore zero
        ' statuses.
        Dim dtbTable As DataTable = objCommDB.pfcSQL_Table_Get(cnnMate, _
            "SELECT SUB, NVL(NM,' ') AS NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN ORDER BY SUB", _
            "KAISYA", gintIni会社, "MAIN", 505)
        Dim intI As Integer

        mintStatus_Max = dtbTable.Rows.Count
        ' With zero rows this ReDims to -1, giving empty arrays, so this loop and the loops in the
        ' other methods simply do nothing.
        ReDim mudtStatus_SET(mintStatus_Max - 1)
        ReDim mstrStatus_NM(mintStatus_Max - 1)
        For intI = 0 To mintStatus_Max - 1
            mudtStatus_SET(intI).intCd = dtbTable.Rows(intI).Item("SUB")
            mudtStatus_SET(intI).blnSEL = True
            mstrStatus_NM(intI) = dtbTable.Rows(intI).Item("NM")
        Next
    End Sub
    '**********************************************************************************
    '　機能：全て選択に戻す
    '**********************************************************************************
    Public Sub subStatus_AllSel()
        Dim intI As Integer

        For intI = 0 To mintStatus_Max - 1
            mudtStatus_SET(intI).blnSEL = True
        Next
    End Sub
    '**********************************************************************************
    '　機能：「コード 名称」の一覧を選択の印付きで出し、ＯＫなら印を選択として残す
    '**********************************************************************************
    Public Sub subStatus_Select(ByVal frmOwner As Form)
        Dim intI As Integer

        clbStatus.Items.Clear()
        For intI = 0 To mintStatus_Max - 1
            ' List item i stands for array entry i; the code is formatted without padding, so code
            ' 7 shows as 7 followed by a space and the name.
            clbStatus.Items.Add(Format(mudtStatus_SET(intI).intCd, "####0") & " " & mstrStatus_NM(intI), mudtStatus_SET(intI).blnSEL)
        Next
        ' ShowDialog does not dispose the form on close, so the same dialog can be shown again
        ' later. Cancel leaves every selection unchanged.
        If Me.ShowDialog(frmOwner) = DialogResult.OK Then
            For intI = 0 To mintStatus_Max - 1
                mudtStatus_SET(intI).blnSEL = clbStatus.GetItemChecked(intI)
            Next
        End If
    End Sub
End Class
