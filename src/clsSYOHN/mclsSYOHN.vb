Namespace clsSYOHN

    ''' <summary>
    ''' 商品マスタ: 商品名と商品の項目を読む (削除されていない商品だけ)
    ''' </summary>
    Public Class mclsSYOHN

        Public Structure SYOHN項目
            Public mintKAISYA As Integer
            Public mintTENPO As Integer
            Public mlngCD As Long
            Public mstrNM As String
            Public mintBUMON As Integer
            Public mintMAKER As Integer
            Public mintTANABAN As Integer
            Public mdecUKIN As Decimal
            Public mdecUKINS As Decimal
            Public mdecDKIN As Decimal
            Public mdecDKINS As Decimal
            Public mintURITAX As Integer
            Public mintSIRTAX As Integer
            Public mstrHINBAN As String
            Public mstrCOLOR As String
            Public mstrSSIZE As String
            Public mintTANI As Integer
        End Structure

        Public mcnnMate As OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' When this is 1, pfc商品行_get reads the store 0 row whatever store is asked for, so every
        ''' store shares one product row.
        ''' </summary>
        Public mintSyohnTenpoLock As Integer    '1: 商品は店舗 0 で持つ

        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mstrSyohn_Name As String = ""

        ''' <summary>
        ''' Only element 0 is used: fnc商品_get takes its keys from it and writes the results back
        ''' into the same element.
        ''' </summary>
        Public mudtSYOHN(0) As SYOHN項目

        ''' <summary>
        ''' mintKaisya・mintTenpo・mlngCd の商品名を mstrSyohn_Name に入れる (無ければ "")。見つかれば True
        ''' </summary>
        Public Function fncSyohn_Check() As Boolean
            ' This uses the class fields mintKaisya, mintTenpo and mlngCd, not mudtSYOHN(0).
            Dim row As DataRow = pfc商品行_get(mintKaisya, mintTenpo, mlngCd)

            ' The name is cleared before the check, so a failed lookup never leaves the previous
            ' product's name behind.
            mstrSyohn_Name = ""
            If row Is Nothing Then Return False

            mstrSyohn_Name = row("NM") & ""
            Return True
        End Function

        Public Sub sub商品_Clear_All()
            ' ReDim sets every field to zero or Nothing, keys included, so KAISYA, TENPO and CD
            ' must be set again before fnc商品_get; the strings are then set to "" rather than left
            ' as Nothing.
            ReDim mudtSYOHN(0)
            With mudtSYOHN(0)
                .mstrNM = ""
                .mstrHINBAN = ""
                .mstrCOLOR = ""
                .mstrSSIZE = ""
            End With
        End Sub

        ''' <summary>
        ''' mudtSYOHN(0) の会社・店舗・商品コードで読む。見つかれば True
        ''' </summary>
        Public Function fnc商品_get() As Boolean
            With mudtSYOHN(0)
                Dim row As DataRow = pfc商品行_get(.mintKAISYA, .mintTENPO, .mlngCD)
                ' When the product is missing or deleted, the fields keep their earlier values;
                ' nothing is cleared.
                If row Is Nothing Then Return False

                .mstrNM = row("NM") & ""
                ' Numeric columns come back through NVL as 0 when null, so CInt and CDec never see
                ' a null; NM, HINBAN, COLOR and SSIZE are not wrapped, and & "" turns a null into
                ' "".
                .mintBUMON = CInt(row("BUMON"))
                .mintMAKER = CInt(row("MAKER"))
                .mintTANABAN = CInt(row("TANABAN"))
                .mdecUKIN = CDec(row("UKIN"))
                .mdecUKINS = CDec(row("UKINS"))
                .mdecDKIN = CDec(row("DKIN"))
                .mdecDKINS = CDec(row("DKINS"))
                .mintURITAX = CInt(row("URITAX"))
                .mintSIRTAX = CInt(row("SIRTAX"))
                .mstrHINBAN = row("HINBAN") & ""
                .mstrCOLOR = row("COLOR") & ""
                .mstrSSIZE = row("SSIZE") & ""
                .mintTANI = CInt(row("TANI"))
            End With
            Return True
        End Function

        ''' <summary>
        ''' 商品の行を読む (店舗ロック 1 のときは店舗 0 の行)。無ければ Nothing
        ''' </summary>
        Private Function pfc商品行_get(ByVal intKaisya As Integer, ByVal intTenpo As Integer, ByVal lngCd As Long) As DataRow
            ' intTenpo is passed ByVal, so only the local copy changes. For example, lock 1 with
            ' store 5 queries TENPO = 0, and the caller's mudtSYOHN(0).mintTENPO stays 5.
            If mintSyohnTenpoLock = 1 Then
                intTenpo = 0
            End If
            ' DELDATE = 0 excludes deleted products, and a null DELDATE also fails the test.
            ' Either case gives Nothing, the same as a missing code or a DB error.
            Return cls共通.fnc行_get(mcnnMate,
                "SELECT NM, NVL(BUMON, 0) AS BUMON, NVL(MAKER, 0) AS MAKER, NVL(TANABAN, 0) AS TANABAN," &
                " NVL(UKIN, 0) AS UKIN, NVL(UKINS, 0) AS UKINS, NVL(DKIN, 0) AS DKIN, NVL(DKINS, 0) AS DKINS," &
                " NVL(URITAX, 0) AS URITAX, NVL(SIRTAX, 0) AS SIRTAX, HINBAN, COLOR, SSIZE, NVL(TANI, 0) AS TANI" &
                " FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD AND DELDATE = 0",
                ":KAISYA", intKaisya, ":TENPO", intTenpo, ":CD", lngCd)
        End Function

    End Class

End Namespace
