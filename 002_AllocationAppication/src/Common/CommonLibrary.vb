Namespace Common

Public Class CommonLibrary

    ''' <summary>
    ''' 数値文字列の前を指定の文字で埋める
    ''' </summary>
    ''' <param name="in_string">対象の文字列（数値文字列）</param>
    ''' <param name="length">文字列長</param>
    ''' <param name="pad_string">埋める文字</param>
    ''' <returns>文字</returns>
    Public Shared Function lpad(ByVal in_string As String, ByVal length As Integer, ByVal pad_string As String) As String
        Dim i As Integer
        Dim ret_string As String

        ret_string = in_string
        ' When in_string is already length characters or longer, the loop runs zero times and the
        ' text is returned as is, never truncated. For example, lpad("7", 3, "0") = "007".
        For i = 1 To length - Len(in_string)
            ret_string = pad_string & ret_string
        Next i

        lpad = ret_string
    End Function

    ''' <summary>
    ''' 数値文字列の後を指定の文字で埋める
    ''' </summary>
    ''' <param name="in_string">対象の文字列（数値文字列）</param>
    ''' <param name="length">文字列長</param>
    ''' <param name="pad_string">埋める文字</param>
    ''' <returns>文字</returns>
    Public Shared Function rpad(ByVal in_string As String, ByVal length As Integer, ByVal pad_string As String) As String
        Dim i As Integer
        Dim ret_string As String

        ret_string = in_string
        ' Same rule as lpad, but padding goes on the right, so rpad("7", 3, "0") = "700". A
        ' multi-character pad_string is added whole each time.
        For i = 1 To length - Len(in_string)
            ret_string = ret_string & pad_string
        Next i

        rpad = ret_string
    End Function

    ''' <summary>
    ''' 小数点指定桁で切り捨て（引数の仮数桁で処理）
    ''' </summary>
    ''' <param name="dValue">丸め対象の数値</param>
    ''' <param name="iDigits">小数点以下の桁数</param>
    ''' <returns>丸め処理後の数値</returns>
    ''' <remarks>http://q.hatena.ne.jp/1306245763</remarks>
    Public Shared Function ToRoundDown(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        ' Truncates toward zero: ToRoundDown(1.239, 2) = Floor(123.9) / 100 = 1.23, and -1.239
        ' gives Ceiling(-123.9) / 100 = -1.23. Decimal keeps 0.29 * 100 at 29, where Double gives
        ' 28.999999999999996.
        Dim dCoef As Decimal = CDec(10 ^ iDigits)
        Return If(dValue > 0, Math.Floor(CDec(dValue) * dCoef), Math.Ceiling(CDec(dValue) * dCoef)) / dCoef
    End Function

End Class

End Namespace
