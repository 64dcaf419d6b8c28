'***********************************************************************************
'　ヘッダー表示パネル：NAME(0) はタイトル、NAME(1)～(11) は一行に並べる
'***********************************************************************************
Public Class CntHP
    Inherits Panel

    Public mcntHP_NAME(11) As String

    Dim lblTitle As New Label
    Dim lblInfo As New Label

    Public Sub New()
        Me.Dock = DockStyle.Top
        Me.Height = 70
        lblTitle.Font = New Font(Me.Font.FontFamily, 18, FontStyle.Bold)
        lblTitle.SetBounds(10, 5, 900, 35)
        lblInfo.SetBounds(10, 45, 900, 20)
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(lblInfo)
    End Sub
    '**********************************************************************************
    '　機能：初期化
    '**********************************************************************************
    Public Sub mcntHP_Init()
        ReDim mcntHP_NAME(11)
        ' Redraws at once, so clearing the names also blanks both labels.
        mcntHP_Disp()
    End Sub
    '**********************************************************************************
    '　機能：表示
    '**********************************************************************************
    Public Sub mcntHP_Disp()
        Dim intI As Integer
        Dim strInfo As String = ""

        lblTitle.Text = mcntHP_NAME(0)
        For intI = 1 To 11
            ' Len of an unset entry is 0, so skipped entries add no extra spaces: name 1 = A, name
            ' 2 empty and name 3 = B give "A B".
            If Len(mcntHP_NAME(intI)) > 0 Then
                strInfo = strInfo & mcntHP_NAME(intI) & " "
            End If
        Next
        ' TrimEnd removes the one trailing space left after the last appended name.
        lblInfo.Text = strInfo.TrimEnd
    End Sub
End Class
