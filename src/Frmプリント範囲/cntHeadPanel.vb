Namespace Frmプリント範囲

    ''' <summary>
    ''' 画面上部のヘッダー。mcntHP_NAME の (0) タイトル (1) システム名 (2) バージョン (3)(4) 店舗
    ''' (5)(6) 端末 (7)(8) 担当者 (11) プリンター を mcntHP_Disp で表示する。
    ''' </summary>
    Public Class cntHeadPanel
        Inherits Panel

        ''' <summary>
        ''' Slots 0–11 follow the class summary. Assigning a slot changes nothing on screen until
        ''' mcntHP_Disp copies the slots into the labels.
        ''' </summary>
        Public mcntHP_NAME(11) As String
        ''' <summary>
        ''' Row i of mintPos gives X, Y and width for label i. For example, row 11 {8, 52, 230} puts
        ''' the printer label at X 8, Y 52, 230 px wide, under the system name and version in rows 1
        ''' and 2.
        ''' </summary>
        Private mlblName(11) As Label
        '表示位置 X, Y, 幅
        Private Shared ReadOnly mintPos(,) As Integer = { _
            {250, 6, 500}, {8, 4, 230}, {8, 28, 230}, {770, 4, 90}, {860, 4, 130}, {770, 28, 90}, _
            {860, 28, 130}, {770, 52, 90}, {860, 52, 60}, {920, 52, 80}, {250, 54, 500}, {8, 52, 230}}

        Public Sub New()
            Dim i As Integer
            Me.Height = 76
            Me.BackColor = Color.Navy
            For i = 0 To 11
                mlblName(i) = New Label
                With mlblName(i)
                    .Location = New Point(mintPos(i, 0), mintPos(i, 1))
                    .Size = New Size(mintPos(i, 2), 20)
                    .ForeColor = Color.White
                End With
                Me.Controls.Add(mlblName(i))
            Next
            ' The title label is made 44 px tall and centred so the 18pt bold font that
            ' mcntHP_Disp sets fits inside it.
            mlblName(0).Height = 44
            mlblName(0).TextAlign = ContentAlignment.MiddleCenter
        End Sub

        Public Sub mcntHP_Init()
            ' ReDim without Preserve sets all 12 slots to Nothing. The labels keep their old text
            ' until mcntHP_Disp runs.
            ReDim mcntHP_NAME(11)
        End Sub

        Public Sub mcntHP_Disp()
            Dim i As Integer
            mlblName(0).Font = New Font(Me.Font.FontFamily, 18, FontStyle.Bold)
            For i = 0 To 11
                mlblName(i).Text = mcntHP_NAME(i)
            Next
        End Sub

    End Class

End Namespace
