''' <summary>
''' Converts the mail-system identification code between a string and its bytes in the unit image,
''' one character code per byte with &amp;HFF marking the unused tail. ChgCodeToFreeword pads to at
''' least three bytes and ChgFreewordToCode stops at the first &amp;HFF, so "12" becomes 31 32 FF
''' and reads back as "12".
''' </summary>
Module mdlFreeword

    '*****************************************************************
    '**
    '** 名称 : ChgCodeToFreeword
    '** 機能 : 識別コード文字列をEEPROM用のバイト列に変換する
    '**
    '** 入力 Data1: strCode　識別コード
    '** 出力      : 戻り値　1文字1バイト、3バイト未満の残りは&HFF
    '** 備考 : Nothingは""として扱う
    '*****************************************************************
    Public Function ChgCodeToFreeword(ByVal strCode As String) As Byte()
        Dim tmpB() As Byte
        Dim intIndex As Integer
        Dim intMax As Integer

        intMax = Len(strCode)
        If intMax < 3 Then
            intMax = 3
        End If

        ReDim tmpB(intMax - 1)
        For intIndex = 0 To intMax - 1
            ' Len is used rather than strCode.Length so that Nothing never reaches Chars.
            If intIndex < Len(strCode) Then
                tmpB(intIndex) = AscW(strCode.Chars(intIndex))
            Else
                tmpB(intIndex) = &HFF
            End If
        Next

        ChgCodeToFreeword = tmpB
    End Function

    '*****************************************************************
    '**
    '** 名称 : ChgFreewordToCode
    '** 機能 : EEPROMのバイト列を識別コード文字列に変換する
    '**
    '** 入力 Data1: tmpB　EEPROMの値
    '** 出力      : 戻り値　最初の&HFFの手前までの文字列
    '** 備考 : FF FF FF は""になる
    '*****************************************************************
    Public Function ChgFreewordToCode(ByVal tmpB() As Byte) As String
        Dim strCode As String
        Dim intIndex As Integer

        strCode = ""
        For intIndex = 0 To UBound(tmpB)
            ' Bytes after the first &HFF are ignored, and an empty array gives "" because its
            ' UBound is -1.
            If tmpB(intIndex) = &HFF Then
                Exit For
            End If
            strCode = strCode & ChrW(tmpB(intIndex))
        Next

        ChgFreewordToCode = strCode
    End Function

End Module
