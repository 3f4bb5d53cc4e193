''' <summary>
''' Replaces the unit's COM-port exchange with a file. The file's hex text is parsed into tmpEEPRD,
''' and EEPtoIntSet turns it into udtWL110A20NowCfg, whose public fields are printed. IntSettoEEP
''' then rebuilds tmpEEPWD from those settings, and it is printed back as hex text. Each step reads
''' the shared module state that the step before it filled, so the order cannot change.
''' </summary>
Module mdlMain

    '*****************************************************************
    '**
    '** 名称 : Main
    '** 機能 : 設定画面の読み込み・書き込みを、COMポートの代わりにファイルで行う例
    '**
    '** 入力 Data1: strArgs　IMAGEFILE [PORTNO PORTNAME...]
    '** 出力      : 戻り値　正常0、エラー1
    '** 備考 : IMAGEFILEは本体が送る217バイトの16進数字、空白と改行は読み飛ばす
    '*****************************************************************
    Function Main(ByVal strArgs() As String) As Integer
        Dim tmpDigits As New List(Of Byte)
        Dim tmpChar As Byte
        Dim tmpField As System.Reflection.FieldInfo
        Dim tmpArray As Object
        Dim intIndex As Integer
        Dim bytU As Byte
        Dim bytL As Byte
        Dim strImage As String

        ' The port is checked only when a second argument is given; otherwise useComNo and
        ' useComName keep whatever values they already hold.
        If UBound(strArgs) >= 1 Then
            useComNo = CInt(strArgs(1))
            If Not G_CheckComm(useComNo, strArgs.Skip(2).ToArray()) Then
                Console.WriteLine(G_NOCOMNO_MESS)
                Return 1
            End If
            useComName = "COM" & useComNo
            Console.WriteLine("useComName=" & useComName)
        End If

        For Each tmpChar In System.IO.File.ReadAllBytes(strArgs(0))
            ' For example, the text "3C 0A" followed by CR LF leaves the four digits 3, C, 0 and
            ' A, which become the bytes &H3C and &H0A.
            If tmpChar <> &H20 And tmpChar <> &HD And tmpChar <> &HA Then
                tmpDigits.Add(tmpChar)
            End If
        Next
        For intIndex = 0 To G_EEP_MAX_NUM - 1
            ' OrElse stops the pair from being indexed when the file has fewer than two digits per
            ' byte; digits after the first G_EEP_MAX_NUM pairs are ignored.
            If tmpDigits.Count < intIndex * 2 + 2 OrElse Not ToHex2(tmpDigits(intIndex * 2), tmpDigits(intIndex * 2 + 1), tmpEEPRD(intIndex)) Then
                Console.WriteLine(G_TUUSINFRR_MESS)
                Return 1
            End If
        Next

        EEPtoIntSet()
        For Each tmpField In GetType(WL110A20Cfg).GetFields()
            If tmpField.FieldType.IsArray Then
                tmpArray = tmpField.GetValue(udtWL110A20NowCfg)
                ' Arrays are printed from index 1 because WL110A20Cfg leaves index 0 unused.
                For intIndex = 1 To UBound(tmpArray)
                    Console.WriteLine(tmpField.Name & "(" & intIndex & ")=" & tmpArray(intIndex))
                Next
            Else
                Console.WriteLine(tmpField.Name & "=" & tmpField.GetValue(udtWL110A20NowCfg))
            End If
        Next

        IntSettoEEP()
        strImage = "tmpEEPWD="
        ' The loop runs from 0 to G_EEP_MAX_NUM because tmpEEPWD holds its data one index later
        ' than tmpEEPRD, and the tests expect index 0 to be 217.
        For intIndex = 0 To G_EEP_MAX_NUM
            ToAscii2(tmpEEPWD(intIndex), bytU, bytL)
            strImage = strImage & ChrW(bytU) & ChrW(bytL)
        Next
        Console.WriteLine(strImage)
        Return 0
    End Function

End Module
