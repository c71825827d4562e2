Namespace cls共通

    ''' <summary>
    ''' 日付管理: 締日から月度の開始日を求める
    ''' </summary>
    Public Class mCls日付管理

        Public mint週開始 As Integer        '週開始曜日
        Public mint期首 As Integer          '期首月
        Public mint締日 As Integer          '締日 (31 以上 = 月末)
        Public mintStartDate As Integer     '基準日 (yyyyMMdd)

        ''' <summary>
        ''' mintStartDate を含む月度の初日 (yyyyMMdd): 前の締日の翌日。月末締めなら月の 1 日
        ''' </summary>
        Public ReadOnly Property mintStart月日付 As Integer
            Get
                Dim datDate As Date = DateSerial(mintStartDate \ 10000, (mintStartDate \ 100) Mod 100, mintStartDate Mod 100)
                Dim dat締日 As Date = pfc締日(datDate)

                '締日までは前月の締日の翌日から
                If datDate <= dat締日 Then
                    dat締日 = pfc締日(datDate.AddMonths(-1))
                End If
                Return CInt(Format(dat締日.AddDays(1), "yyyyMMdd"))
            End Get
        End Property

        ''' <summary>
        ''' その月の締日 (締日が月の日数を超えるときは月末)
        ''' </summary>
        Private Function pfc締日(ByVal datDate As Date) As Date
            Return DateSerial(datDate.Year, datDate.Month, Math.Min(mint締日, Date.DaysInMonth(datDate.Year, datDate.Month)))
        End Function

    End Class

End Namespace
