Imports Xunit

' The module keeps its settings and images in globals, so every test stays in this one class and
' runs one at a time.
Public Class mdlCommTest

    '*****************************************************************
    '**
    '** 名称 : SetImage
    '** 機能 : tmpEEPRDを空の本体(全て&HFF)にして、指定位置から値を置く
    '**
    '** 備考 : テスト用
    '*****************************************************************
    Private Sub SetImage(ByVal intStart As Integer, ParamArray tmpB() As Byte)
        Dim intIndex As Integer

        ' Only a call starting at 0 resets the image to &HFF, so each test calls SetImage(0, ...)
        ' first and later calls lay more bytes over it; intStart is a read-image offset.
        If intStart = 0 Then
            For intIndex = 0 To G_EEP_MAX_NUM - 1
                tmpEEPRD(intIndex) = &HFF
            Next
        End If
        For intIndex = 0 To UBound(tmpB)
            tmpEEPRD(intStart + intIndex) = tmpB(intIndex)
        Next
    End Sub

    <Fact>
    Public Sub CheckCommFindsChosenPort()
        Assert.True(G_CheckComm(3, New String() {"COM1", "COM3"}))
    End Sub

    <Fact>
    Public Sub CheckCommMatchesWholeNameWithinTenEntries()
        Dim strNames(10) As String

        ' COM10 must not match port 1, so the whole name is compared, not a prefix.
        Assert.False(G_CheckComm(1, New String() {"COM10"}))

        ' Index 9 is the tenth entry and is still found; the same name at index 10 is not, and the
        ' Nothing entries before it are passed over.
        strNames(9) = "COM5"
        Assert.True(G_CheckComm(5, strNames))
        strNames(9) = Nothing
        strNames(10) = "COM5"
        Assert.False(G_CheckComm(5, strNames))
    End Sub

    <Fact>
    Public Sub HexTextGoesBothWays()
        Dim bytU As Byte
        Dim bytL As Byte
        Dim bytValue As Byte

        ToAscii2(&H3C, bytU, bytL)
        Assert.Equal("3C", ChrW(bytU) & ChrW(bytL))
        Assert.True(ToHex2(bytU, bytL, bytValue))
        Assert.Equal(CByte(&H3C), bytValue)
    End Sub

    <Fact>
    Public Sub HexTextIsUpperCaseAndRefusesFF()
        Dim bytU As Byte
        Dim bytL As Byte
        Dim bytValue As Byte

        ToAscii2(&HAF, bytU, bytL)
        Assert.Equal("AF", ChrW(bytU) & ChrW(bytL))

        ' The preset &H55 shows that a failed parse leaves the output byte unchanged, which is why
        ' Main checks the result rather than the byte.
        bytValue = &H55
        Assert.False(ToHex2(&HFF, &H30, bytValue))
        Assert.False(ToHex2(&H30, &HFF, bytValue))
        Assert.Equal(CByte(&H55), bytValue)
    End Sub

    <Fact>
    Public Sub TelNumberPacksAndUnpacks()
        Dim tmpB(11) As Byte

        ' Digits pack two per byte with the first in the high nibble, '*' as A; &HF ends the
        ' number and fills the rest of the 12 bytes.
        TeltoB(tmpB, "03*1")
        Assert.Equal(New Byte() {&H3, &HA1, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}, tmpB)
        Assert.Equal("03*1", BToTel(tmpB))
    End Sub

    <Fact>
    Public Sub NumberFieldsMapSymbolsAndEnds()
        Dim tmpB(11) As Byte
        Dim tmpHead(3) As Byte
        Dim tmpTejyun(9) As Byte

        ' '#' packs as B and ',' as C; an odd count ends in a low F nibble, as 5F shows.
        TeltoB(tmpB, "1#2,5")
        Assert.Equal(New Byte() {&H1B, &H2C, &H5F, &HFF}, tmpB.Take(4).ToArray())
        Assert.Equal("1#2,5", BToTel(tmpB))

        CentorNumtoB(tmpB, "090*#,")
        Assert.Equal(New Byte() {&H9, &HA, &HBC, &HFF}, tmpB.Take(4).ToArray())
        Assert.Equal("090*#,", BToCentorNum(tmpB))

        TelHeadtoB(tmpHead, "031")
        Assert.Equal(New Byte() {&H3, &H1F, &HFF, &HFF}, tmpHead)
        Assert.Equal("031", BToTelHead(tmpHead))

        ' Procedure text also accepts 'D' as nibble D.
        TejyuntoB(tmpTejyun, "1#D2")
        Assert.Equal(New Byte() {&H1B, &HD2, &HFF}, tmpTejyun.Take(3).ToArray())
        Assert.Equal("1#D2", BToTejyun(tmpTejyun))

        ' Empty and Nothing both give an all-&HFF field, which reads back as "".
        TeltoB(tmpB, "")
        Assert.All(tmpB, Sub(bytValue) Assert.Equal(CByte(&HFF), bytValue))
        Assert.Equal("", BToTel(tmpB))
        TejyuntoB(tmpTejyun, Nothing)
        Assert.All(tmpTejyun, Sub(bytValue) Assert.Equal(CByte(&HFF), bytValue))
        Assert.Equal("", BToTejyun(tmpTejyun))
    End Sub

    <Fact>
    Public Sub ReadsUnitSettings()
        ' The shared settings are replaced first so values left by another test cannot pass for
        ' values read here.
        udtWL110A20NowCfg = New WL110A20Cfg
        ' Byte 2 of &H05 sets intSettenType 1 and 3, byte 3 gives 24 directly, and bytes 4 and 5,
        ' &H012C or 300, give chat time 3000.
        SetImage(0, &H85, &HA, &H5, 24, &H1, &H2C)
        ' Bytes 12 and 13, &H7530 or 30000, give the power cut time 300000.
        SetImage(12, &H75, &H30, &HE1)
        ' Only destination 1 has a voice number, so destination 2 reads as empty from its &HFF
        ' bytes.
        SetImage(26, &H3, &HA1)
        SetImage(98, &H1B, &HD2)
        SetImage(108, &H9, &HCF)
        SetImage(120, &H12, &H3F)
        ' The code bytes at 214 to 216 are read as characters, giving "123".
        SetImage(214, &H31, &H32, &H33)

        EEPtoIntSet()

        With udtWL110A20NowCfg
            Assert.Equal(0, .intDialType)
            Assert.True(.blnKidou60Sec)
            Assert.Equal(0, .intOnseiEnd)
            Assert.True(.blnSMSKobetuKaijo)
            Assert.Equal({True, False, True}, {.blnMailSiyou, .blnMailKobetuKaijo, .blnMailZenKaijo})
            Assert.Equal({0, 1, 0, 1, 0}, .intSettenType)
            Assert.Equal(24, .intSMSTeikiJikan)
            Assert.Equal(3000L, .lngChatTime(1))
            Assert.Equal(300000L, .lngPowerCutTime)
            Assert.Equal({False, True, False, False, False, False, True}, .blnIN1)
            Assert.Equal("03*1", .strTelNumb(1))
            Assert.Equal("", .strTelNumb(2))
            Assert.Equal("1#D2", .strSMSTuuhouTejyun)
            Assert.Equal("09,", .strSMSCentorNum)
            Assert.Equal("123", .strTelNumbSMS(1))
            Assert.Equal("", .strMailTuuhouTejyun)
            Assert.Equal("123", .strMailSikibetuCode)
        End With
    End Sub

    <Fact>
    Public Sub ReadTakesDialTypesAndTimesInRangeOnly()
        udtWL110A20NowCfg = New WL110A20Cfg
        udtWL110A20NowCfg.lngChatTime(1) = 5000
        udtWL110A20NowCfg.lngPowerCutTime = 7000
        ' Byte 0 of &H12 gives dial type 2 and intOnseiEnd 1; word &H0045, or 69, leaves chat time
        ' 1 at its preset 5000; &HEA60, or 60000, gives 600000; &H7531 leaves the power cut time
        ' at 7000.
        SetImage(0, &H12, 0, 0, 0, 0, &H45, &HEA, &H60, &HEA, &H61, &HFF, &HFF, &H75, &H31)

        EEPtoIntSet()

        With udtWL110A20NowCfg
            Assert.Equal(2, .intDialType)
            Assert.Equal(1, .intOnseiEnd)
            Assert.Equal({0L, 5000L, 600000L, 0L, 0L}, .lngChatTime)
            Assert.Equal(7000L, .lngPowerCutTime)
            Assert.Equal("", .strMailSikibetuCode)
        End With

        ' Starting from 0 clears the image again; word &H0046, or 70, is the lowest accepted and
        ' gives 700, and byte 0 of &H00 reads as dial type 1.
        SetImage(0, &H0, 0, 0, 0, 0, &H46)
        EEPtoIntSet()
        Assert.Equal(1, udtWL110A20NowCfg.intDialType)
        Assert.Equal(700L, udtWL110A20NowCfg.lngChatTime(1))
    End Sub

    <Fact>
    Public Sub WritesSettingsOneIndexLater()
        udtWL110A20NowCfg = New WL110A20Cfg
        With udtWL110A20NowCfg
            .intDialType = 2
            .intSettenType(2) = 1
            .intSMSTeikiJikan = 24
            ' 600000 is written as &HEA60 and 1239 as &H007B, or 123, so the write divides by ten
            ' and drops the remainder.
            .lngChatTime(1) = 600000
            .lngChatTime(2) = 1239
            .lngPowerCutTime = 300000
            .blnTeikiSMS(6) = True
            .strTelNumb(1) = "03*1"
            .strMailSikibetuCode = "12"
        End With

        IntSettoEEP()

        ' The write image carries 217 ahead of the data, so read-image byte n sits at tmpEEPWD(n +
        ' 1).
        Assert.Equal(CByte(217), tmpEEPWD(0))
        Assert.Equal(New Byte() {&HA, &H0, &H2, 24, &HEA, &H60, &H0, &H7B}, tmpEEPWD.Skip(1).Take(8).ToArray())
        Assert.Equal(New Byte() {&H75, &H30}, tmpEEPWD.Skip(13).Take(2).ToArray())
        ' blnTeikiSMS(6) on its own is expected to give &H20 at image byte 25.
        Assert.Equal(CByte(&H20), tmpEEPWD(26))
        Assert.Equal(New Byte() {&H3, &HA1, &HFF}, tmpEEPWD.Skip(27).Take(3).ToArray())
        ' ChgCodeToFreeword pads the code "12" to three bytes with &HFF.
        Assert.Equal(New Byte() {&H31, &H32, &HFF}, tmpEEPWD.Skip(215).Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub WriteDerivesBitsFromFilledNumbers()
        udtWL110A20NowCfg = New WL110A20Cfg
        With udtWL110A20NowCfg
            .intDialType = 1
            ' These flags are set on destinations that have no number: destination 1 has no voice
            ' number and destination 2 has no SMS number.
            .blnZenkaijo(1) = True
            .blnTeihuku(1) = True
            .strTelNumb(2) = "1"
            .blnTeikiSMS(2) = True
            .strTelNumbSMS(3) = "2"
        End With
        IntSettoEEP()
        Assert.Equal(CByte(&H48), tmpEEPWD(1))
        ' Image byte 1 stays 0 because blnTeikiSMS(2) has no SMS number to go with it.
        Assert.Equal(CByte(&H0), tmpEEPWD(2))

        With udtWL110A20NowCfg
            .blnZenkaijo(2) = True
            .blnTeihukuSMS(3) = True
            .blnTeikiSMS(3) = True
        End With
        IntSettoEEP()
        ' blnZenkaijo(2), whose destination now has a number, adds &H20 to byte 0, and the
        ' destination 3 SMS flags give &H11 in byte 1.
        Assert.Equal(CByte(&H68), tmpEEPWD(1))
        Assert.Equal(CByte(&H11), tmpEEPWD(2))
    End Sub

    <Fact>
    Public Sub WrittenImageReadsBackTheSameSettings()
        Dim udtSaved As WL110A20Cfg
        Dim intIndex As Integer
        Dim tmpField As System.Reflection.FieldInfo

        udtSaved = New WL110A20Cfg
        With udtSaved
            .intDialType = 1
            .blnKidou60Sec = True
            .intOnseiEnd = 1
            .blnSMSKobetuKaijo = True
            .blnMailSiyou = True
            .blnMailKobetuKaijo = True
            .blnMailZenKaijo = True
            ' Times are multiples of ten inside the accepted range, so the write's division loses
            ' nothing; 700 + 10000n gives 10700 to 40700.
            .intSMSTeikiJikan = 240
            .lngPowerCutTime = 300000
            For intIndex = 1 To 4
                .intSettenType(intIndex) = intIndex Mod 2
                .lngChatTime(intIndex) = 700 + intIndex * 10000
            Next
            For intIndex = 1 To 6
                .blnIN1(intIndex) = (intIndex = 1)
                .blnIN2(intIndex) = (intIndex = 2)
                .blnIN3(intIndex) = (intIndex = 3)
                .blnIN4(intIndex) = (intIndex = 4)
                .blnZenkaijo(intIndex) = (intIndex = 5)
                .blnTeihuku(intIndex) = (intIndex = 6)
                .blnINSMS1(intIndex) = (intIndex <> 1)
                .blnINSMS2(intIndex) = (intIndex <> 2)
                .blnINSMS3(intIndex) = (intIndex <> 3)
                .blnINSMS4(intIndex) = (intIndex <> 4)
                .blnTeihukuSMS(intIndex) = (intIndex <> 5)
                .blnTeikiSMS(intIndex) = (intIndex <> 6)
                .strTelNumb(intIndex) = "03*" & intIndex
                .strTelNumbSMS(intIndex) = "090,#" & intIndex
            Next
            ' Destination 6 has no voice number so that an empty field is checked through the
            ' round trip.
            .strTelNumb(6) = ""
            .strSMSTuuhouTejyun = "1#D23"
            .strSMSCentorNum = "0901234567,*#"
            .strMailTuuhouTejyun = "D#9"
            .strMailCentorNum = "0120"
            .strMailSikibetuCode = "123"
        End With
        udtWL110A20NowCfg = udtSaved

        IntSettoEEP()
        ' Shifting the write image down one index drops its leading byte and turns it into a read
        ' image.
        For intIndex = 0 To G_EEP_MAX_NUM - 1
            tmpEEPRD(intIndex) = tmpEEPWD(intIndex + 1)
        Next
        ' A fresh object makes every compared value come from the image.
        udtWL110A20NowCfg = New WL110A20Cfg
        EEPtoIntSet()

        ' Every public field, arrays included, must come back equal.
        For Each tmpField In GetType(WL110A20Cfg).GetFields()
            Assert.Equal(tmpField.GetValue(udtSaved), tmpField.GetValue(udtWL110A20NowCfg))
        Next
    End Sub

End Class
