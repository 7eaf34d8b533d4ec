' Validates user-entered strings for forms: IP addresses, passwords, digit strings with an
' optional range, and general text with length and character-set limits. Each check returns True
' or False and reports the reason through a ByRef error code. Length limits are measured in
' display width, not characters: the text is encoded to UTF-8, and cntStrLen walks the bytes,
' asking cntCharLen how wide each character is. chkIPAddress builds on the ranged chkNumeric,
' which builds on the plain one. chkString adds the character-set helpers IsAlphabetOrNumerical
' and IsAscii.
Option Strict On
Option Explicit On

Imports DRADEVIO.bt.psda.Core.Library.LdapSettingV4.Utility

Namespace Utility
    Public Class CheckUtl
#Region "  列挙体定義  "

        ''' <summary>メール送信方法種別</summary>
        Friend Enum EAbbrSendMode As Integer
            ''' <summary>メール送信</summary>
            EMAIL = 0
            ''' <summary>FAX送信(モード)</summary>
            FAX
            ''' <summary>IFAX</summary>
            IFAX
        End Enum
#End Region

#Region " チェック関連 "

        ''' <summary>エラーコード定義</summary>
        Friend Enum EChkErrorCode As Integer
            ''' <summary>エラーなし</summary>
            NONE = 0
            ''' <summary>入力必須項目エラー</summary>
            NECESSARY
            ''' <summary>文字数超過</summary>
            MAX_LENGTH
            ''' <summary>半角英数・半角空文字チェックエラー</summary>
            ALPHABET_OR_NUM
            ''' <summary>ASCIIコードチェックエラー</summary>
            ASCII
            ''' <summary>円マークのみエラー</summary>
            YEN_ZERO
            ''' <summary>文字列禁止チェックエラー</summary>
            PROHIBITION
            ''' <summary>数字チェックエラー（半角）</summary>
            NUMERIC
            ''' <summary>入力範囲エラー</summary>
            RANGE
            ''' <summary>IPアドレス入力形式エラー</summary>
            IP_FORMAT
        End Enum


        ''' <summary>
        ''' IPアドレスチェック
        ''' </summary>
        ''' <param name="strCheckValue">チェックする値</param>
        ''' <param name="enmErrorCode">エラーコード</param>
        ''' <returns>チェック結果</returns>
        ''' <remarks>
        ''' チェックする値がnullか空文字列の場合
        ''' ・必須(入力必須)するなら必須エラー
        ''' 
        ''' チェックする値がnull/空文字列でない場合
        ''' ・数字(半角)と範囲チェック
        ''' </remarks>
        Friend Shared Function chkIPAddress(ByVal strCheckValue As String, ByRef enmErrorCode As EChkErrorCode) As Boolean
            '指定された文字列の必須チェック
            If strCheckValue = "" Then
                ' Both Nothing and "" reach this branch, since VB's string equality treats Nothing
                ' as an empty string.
                enmErrorCode = EChkErrorCode.NECESSARY
                Return False
            End If

            ' The split must yield exactly four parts: "1.2.3" gives upper bound 2 and "1.2.3.4.5"
            ' gives 4, so both fail with IP_FORMAT.
            Dim strArrAddress() As String
            Dim intCnt As Integer

            strArrAddress = strCheckValue.Split(CChar("."))
            If strArrAddress.GetUpperBound(0) <> 3 Then
                enmErrorCode = EChkErrorCode.IP_FORMAT
                Return False
            End If

            '各項目について、数字・範囲チェックを行います。
            For intCnt = 0 To 3
                ' Each octet must be 1 to 3 digits with a value from 0 to 255. Any failure from
                ' chkNumeric, such as NECESSARY for the empty octet in "1..2.3" or RANGE for
                ' "256", is reported as IP_FORMAT.
                If chkNumeric(strArrAddress(intCnt), True, 3, 0, 255, enmErrorCode) = False Then
                    enmErrorCode = EChkErrorCode.IP_FORMAT
                    Return False
                Else
                    '0でもないのにゼロ始まりならエラー
                    If strArrAddress(intCnt).Length > 1 AndAlso strArrAddress(intCnt).Substring(0, 1) = "0" Then
                        enmErrorCode = EChkErrorCode.IP_FORMAT
                        Return False
                    End If
                End If
            Next

            enmErrorCode = EChkErrorCode.NONE
            Return True
        End Function

        ''' <summary>
        ''' パスワードチェック
        ''' </summary>
        ''' <param name="strCheckValue">チェックする値</param>
        ''' <param name="enmErrorCode">エラーコード</param>
        ''' <returns>チェック結果</returns>
        ''' <remarks>
        ''' チェックする値がnullか空文字列の場合
        ''' ・なにもエラーにしない
        ''' 
        ''' チェックする値がnull/空文字列でない場合
        ''' ・禁止文字チェック
        ''' </remarks>
        Friend Shared Function chkPassword(ByVal strCheckValue As String, ByRef enmErrorCode As EChkErrorCode) As Boolean
            ' An empty or Nothing value is accepted, so a password is optional here.
            If strCheckValue = "" Then
                enmErrorCode = EChkErrorCode.NONE
                Return True
            End If

            ' In VB the literal "\0" is the two characters backslash and zero, not a null
            ' character. Only that exact two-character input is rejected with YEN_ZERO.
            If strCheckValue = "\0" Then
                enmErrorCode = EChkErrorCode.YEN_ZERO
                Return False
            End If

            ' A space, a double quote or a plus sign anywhere in the password rejects it.
            If strCheckValue.IndexOf(" "c) > -1 OrElse strCheckValue.IndexOf(""""c) > -1 OrElse strCheckValue.IndexOf("+"c) > -1 Then
                enmErrorCode = EChkErrorCode.PROHIBITION
                Return False
            End If

            enmErrorCode = EChkErrorCode.NONE
            Return True
        End Function

        ''' <summary>
        ''' 指定された文字列の数字(半角)チェック
        ''' </summary>
        ''' <param name="strCheckValue">チェックされる文字列</param>
        ''' <param name="blnNecessary">必須入力か</param>
        ''' <param name="intMaxLength">文字列のサイズ</param>
        ''' <param name="enmErrorCode">エラーコード</param>
        ''' <returns>チェック結果</returns>
        ''' <remarks></remarks>
        Friend Shared Function chkNumeric(ByVal strCheckValue As String, ByVal blnNecessary As Boolean, ByVal intMaxLength As Integer, ByRef enmErrorCode As EChkErrorCode) As Boolean
            ' The checks run in this order: required, empty, width, digits. Only ASCII 0 through 9
            ' pass, so signs, decimal points and full-width digits fail with NUMERIC.
            Dim intLen As Integer

            '指定された文字列の必須チェック
            If blnNecessary AndAlso strCheckValue = "" Then
                enmErrorCode = EChkErrorCode.NECESSARY
                Return False
            End If

            '指定された文字列が空なら無事終了
            If strCheckValue = "" Then
                ' An empty optional value returns True without setting enmErrorCode, so the
                ' caller's earlier value is left as it was.
                Return True
            End If

            'サイズチェック(int16)
            If intMaxLength < cntStrLen(System.Text.Encoding.UTF8.GetBytes(strCheckValue)) Then
                ' This compares display width, not character count. With intMaxLength 3, "1000"
                ' has width 4 and fails here before the digit loop runs.
                enmErrorCode = EChkErrorCode.MAX_LENGTH
                Return False
            End If

            For intLen = 0 To strCheckValue.Length - 1
                Select Case strCheckValue.Chars(intLen)
                    Case "0"c To "9"c
                    Case Else
                        enmErrorCode = EChkErrorCode.NUMERIC
                        Return False
                End Select
            Next

            enmErrorCode = EChkErrorCode.NONE
            Return True
        End Function

        ''' <summary>
        ''' 指定された文字列の数字(半角)チェック
        ''' </summary>
        ''' <param name="strCheckValue">チェックされる文字列</param>
        ''' <param name="blnNecessary">必須入力か</param>
        ''' <param name="intMaxLength">文字列のサイズ</param>
        ''' <param name="intMinValue">最小値</param>
        ''' <param name="intMaxValue">最大値</param>
        ''' <param name="enmErrorCode">エラーコード</param>
        ''' <returns>チェック結果</returns>
        ''' <remarks></remarks>
        Friend Shared Function chkNumeric(ByVal strCheckValue As String, ByVal blnNecessary As Boolean, ByVal intMaxLength As Integer, ByVal intMinValue As Integer, ByVal intMaxValue As Integer, ByRef enmErrorCode As EChkErrorCode) As Boolean
            '文字列の形式チェック
            If chkNumeric(strCheckValue, blnNecessary, intMaxLength, enmErrorCode) = False Then
                ' The error code set by the four-argument overload is passed through unchanged.
                Return False
            End If

            '文字列の範囲チェック
            If CInt(strCheckValue) < intMinValue Or CInt(strCheckValue) > intMaxValue Then
                ' This is reached only after the digit checks pass. For example, "300" with the
                ' range 0 to 255 gives RANGE; both bounds are inclusive.
                enmErrorCode = EChkErrorCode.RANGE
                Return False
            End If

            enmErrorCode = EChkErrorCode.NONE
            Return True
        End Function

        ''' <summary>
        ''' 指定された文字列の文字数チェック(必須入力チェック、英数記号、全角チェックも行います)
        ''' </summary>
        ''' <param name="strCheckValue">チェックされる文字列</param>
        ''' <param name="blnNecessary">必須入力であることを示すBoolean値</param>
        ''' <param name="intMaxLength">文字列のサイズ</param>
        ''' <param name="blnAscii">ASCII(記号を含む半角)のみ可にする場合にTrueを設定</param>
        ''' <param name="blnAlphabetOrNum">半角英数のみ可にする場合(blnAsciiより優先)にTrueを設定</param>
        ''' <param name="blnAlphabetOrNumSpaceOK">半角英数のみ可にする場合に、半角空白のみは入力を許容する</param>
        ''' <param name="enmErrorCode">エラーコード</param>
        ''' <returns>チェック結果</returns>
        ''' <remarks></remarks>
        Friend Shared Function chkString(ByVal strCheckValue As String, ByVal blnNecessary As Boolean, ByVal intMaxLength As Integer, ByVal blnAscii As Boolean, ByVal blnAlphabetOrNum As Boolean, ByVal blnAlphabetOrNumSpaceOK As Boolean, ByRef enmErrorCode As EChkErrorCode) As Boolean
            '指定された文字列の必須チェック
            If blnNecessary AndAlso strCheckValue = "" Then
                ' The checks run in the same order as in chkNumeric: required, empty, width, then
                ' character set. Nothing counts as empty here too.
                enmErrorCode = EChkErrorCode.NECESSARY
                Return False
            End If

            '指定された文字列が空なら無事終了
            If strCheckValue = "" Then
                ' As in chkNumeric, an empty optional value leaves enmErrorCode untouched.
                Return True
            End If

            'サイズチェック
            If intMaxLength < cntStrLen(System.Text.Encoding.UTF8.GetBytes(strCheckValue)) Then
                ' For example, "ab" followed by one three-byte character has width 1 + 1 + 2 = 4,
                ' so it fails when intMaxLength is 3.
                enmErrorCode = EChkErrorCode.MAX_LENGTH
                Return False
            End If

            '英数記号、全角チェック
            If blnAlphabetOrNum = True Then
                ' When both flags are True, only this alphanumeric check runs and the ASCII branch
                ' is skipped.
                If IsAlphabetOrNumerical(strCheckValue, blnAlphabetOrNumSpaceOK) = False Then
                    enmErrorCode = EChkErrorCode.ALPHABET_OR_NUM
                    Return False
                End If
            ElseIf blnAscii = True Then
                If IsAscii(strCheckValue) = False Then
                    enmErrorCode = EChkErrorCode.ASCII
                    Return False
                End If
            End If

            enmErrorCode = EChkErrorCode.NONE
            Return True
        End Function


        ''' <summary>
        ''' 文字数を取得(半全角判定)
        ''' </summary>
        ''' <param name="byt">文字列バイト配列</param>
        Private Shared Function cntStrLen(ByVal byt() As Byte) As Integer
            ' Walks the UTF-8 bytes one character at a time, classifying each by its lead byte:
            ' below 128 is one byte, 192 to 223 starts two bytes, 224 to 239 three, and 240 to 247
            ' four. One- to three-byte characters get their width from cntCharLen. Four-byte
            ' characters always count 2, and any other byte counts 1.
            Dim lngCnt As Integer       '文字列全体のカウンタ
            Dim lngCntStr As Integer    '文字列全体のカウンタ


            Try
                cntStrLen = 0
                ' An empty array has upper bound -1, so the result is 0.
                lngCnt = byt.GetUpperBound(0)
                If lngCnt < 0 Then
                    Exit Try
                End If

                lngCntStr = 0
                Do
                    If (byt(lngCntStr) >= 0 And byt(lngCntStr) <= 127) Then
                        ' カウント
                        cntStrLen += cntCharLen(1, lngCntStr, byt)   ' 1byte
                        lngCntStr += 1
                    ElseIf (byt(lngCntStr) >= 192 And byt(lngCntStr) <= 223) Then
                        cntStrLen += cntCharLen(2, lngCntStr, byt)   ' 2byte
                        lngCntStr += 2
                    ElseIf (byt(lngCntStr) >= 224 And byt(lngCntStr) <= 239) Then
                        cntStrLen += cntCharLen(3, lngCntStr, byt)   ' 3byte
                        lngCntStr += 3
                    ElseIf (byt(lngCntStr) >= 240 And byt(lngCntStr) <= 247) Then
                        cntStrLen = cntStrLen + 2   ' 4byte
                        lngCntStr += 4
                    Else
                        cntStrLen += 1   ' 本来ありえないデータだけど、とりあえず
                        lngCntStr += 1
                    End If
                    ' Advancing by the sequence length can step past the last index, which ends
                    ' the loop. Any exception is caught, and the count gathered so far is
                    ' returned.
                    If lngCntStr > lngCnt Then Exit Try
                Loop
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' 該当文字の文字幅を返します
        ''' </summary>
        Private Shared Function cntCharLen(ByVal iLen As Integer, ByVal iPos As Integer, ByVal byt() As Byte) As Integer
            ' Turns the character's bytes into an uppercase hex string, two digits per byte. It
            ' then matches that string against a fixed set of sequences, including two ranges,
            ' that count as width 1. Anything not listed falls to the byte-length rule: one or two
            ' bytes count 1, and three bytes count 2.
            Dim iCnt As Integer
            Dim str As String = ""

            For iCnt = 1 To iLen
                ' Right("0" + ..., 2) pads single-digit hex values, so byte 10 becomes "0A" rather
                ' than "A". This keeps every byte at two characters, which the string ranges below
                ' rely on.
                str += Right("0" + Hex(byt(iPos + iCnt - 1)).ToUpper, 2)
            Next

            Select Case str
                Case "C2B4"       '´
                    Return 1
                Case "C2A8"       '¨
                    Return 1
                Case "C2B1"       '±
                    Return 1
                Case "C397"       '×
                    Return 1
                Case "C3B7"       '÷
                    Return 1
                Case "C2B0"       '°
                    Return 1
                Case "C2A7"       '§
                    Return 1
                Case "C2B6"       '¶
                    Return 1
                ' These ranges compare strings. Since both ends and the tested value have six hex
                ' digits, string order matches numeric order.
                Case "EFBDA1" To "EFBDBF"     '半角カタカナ・記号
                    Return 1
                Case "EFBE80" To "EFBE9F"     '半角カタカナ
                    Return 1
            End Select

            ' Callers pass only 1, 2 or 3; any other length would fall out of the Select and
            ' return 0.
            Select Case iLen
                Case 1                          '半角文字（ASCII)
                    Return 1
                Case 2                          '2バイト文字
                    Return 1
                Case 3                          '全角文字
                    Return 2
            End Select
        End Function

#Region "  ValidateChildren対応用 "
        ''' <summary>
        ''' 対象文字列が全てASCIIコードであればTrueを返す
        ''' </summary>
        ''' <param name="strCheckValue">対象文字列</param>
        Private Shared Function IsAscii(ByVal strCheckValue As String) As Boolean
            ' Every byte of a multi-byte UTF-8 character is 0x80 or higher, so one non-ASCII
            ' character anywhere is enough to fail.
            Dim bAns As Boolean = True
            Dim byteSrcAns() As Byte = System.Text.Encoding.UTF8.GetBytes(strCheckValue)
            Dim i As Integer

            For i = 0 To UBound(byteSrcAns)
                If (byteSrcAns(i) < 0) Or (byteSrcAns(i) > &H7F) Then
                    'ASCIIコード範囲外のため
                    bAns = False
                    Exit For
                End If
            Next i

            byteSrcAns = Nothing

            Return bAns
        End Function
        ''' <summary>
        ''' 対象文字列が全て英数であればTrueを返す
        ''' </summary>
        ''' <param name="strCheckValue">チェックする文字列</param>
        ''' <param name="bInSpace">半角空白(&amp;H20)を有効にする場合にTrue</param>
        Private Shared Function IsAlphabetOrNumerical(ByVal strCheckValue As String, ByVal bInSpace As Boolean) As Boolean
            Dim bAns As Boolean = True
            Dim i As Integer
            Dim byteChr As Byte

            ' Digits 0-9, A-Z and a-z pass, and non-ASCII bytes lie above 0x7A and always fail.
            ' Byte 0x20 passes when bInSpace is True, because it then equals byteChr. Otherwise
            ' byteChr is the digit 0, so every byte below the digits is rejected.
            If bInSpace = True Then
                byteChr = &H20
            Else
                byteChr = &H30
            End If

            Dim byteSrcAns() As Byte = System.Text.Encoding.UTF8.GetBytes(strCheckValue)

            For i = 0 To UBound(byteSrcAns)
                ' For example, "a-1" fails in both modes, because the hyphen byte lies above 0x20
                ' and below the digits. "a 1" passes only when bInSpace is True.
                If (byteSrcAns(i) < byteChr) Or (byteSrcAns(i) > byteChr And byteSrcAns(i) < &H30) Or _
                   (byteSrcAns(i) > &H39 And byteSrcAns(i) < &H41) Or (byteSrcAns(i) > &H5A And byteSrcAns(i) < &H61) Or (byteSrcAns(i) > &H7A) Then
                    bAns = False
                    Exit For
                End If
            Next i

            byteSrcAns = Nothing

            Return bAns
        End Function
#End Region

#End Region

    End Class
End Namespace
