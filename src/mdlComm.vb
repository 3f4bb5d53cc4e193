''' <summary>
''' Holds the state and conversions used to exchange settings with the unit over a COM port. It
''' provides fixed-size send, receive and EEPROM buffers, the message texts, and routines that move
''' values between the packed EEPROM image and udtWL110A20NowCfg. Reading runs EEPtoIntSet over
''' tmpEEPRD, which decodes bit flags, two-byte times and nibble-packed strings through BToTel,
''' BToTejyun and BToCentorNum. Writing runs IntSettoEEP, which fills tmpEEPWD through TeltoB,
''' TejyuntoB and CentorNumtoB. The write image starts with an extra byte, so each field in tmpEEPWD
''' sits one index above its place in tmpEEPRD.
''' </summary>
Module mdlComm

    '*****************************************************************
    '**
    '**　機　能：通信関連定数定義
    '**
    '**　備　考：
    '*****************************************************************


    '****************** COMポート定数定義　*********************
    Public Const G_COMM_MAX_NUM As Integer = 9
    Public useComNo As Integer          'COMポート番号
    Public useComName As String          'COMポート名称

    '****************** 通信用構造体定義　*********************
    Public wBuf(300) As Byte
    ''' <summary>
    ''' rBuf and rBuf_old have the same 301-byte size as wBuf (indices 0 to 300), so one can be
    ''' copied into another element for element.
    ''' </summary>
    Public rBuf(300) As Byte
    Public rBuf_old(300) As Byte
    ''' <summary>
    ''' wCnt, rCnt, rCnt_old and sCnt are Byte and so hold only 0 to 255.
    ''' </summary>
    Public wCnt As Byte
    Public rCnt As Byte
    Public rCnt_old As Byte
    Public sCnt As Byte
    Public dNo As Byte
    Public tEnd As Boolean
    Public loc As Integer
    Public trFlg As String                  '送受信時トレースエラーフラグ
    Public msFlg As String                  '一部メッセージ表示

    ''' <summary>
    ''' Both trace pointers start at 0 when the module is first loaded.
    ''' </summary>
    Public trStep As Integer = 0            '送受信時トレースポインタ
    Public tr1stOr2nd As Integer = 0        '送受信時トレースポインタ

    Public strDataReceived As String

    Public SorB As Integer              '根割れ区別用
    Public wlVer As String              '本体のソフトバージョン

    '****************** EEPROM用定義　*********************
    Public Const G_EEP_MAX_NUM As Integer = 217
    ''' <summary>
    ''' EEPtoIntSet accepts a decoded chat time only up to this value, in lngChatTime's units; it
    ''' corresponds to a stored 16-bit code of 60000.
    ''' </summary>
    Public Const G_MAX_NUD As Integer = 600000
    ''' <summary>
    ''' Ceiling for the decoded lngPowerCutTime; a stored code of 30000 or less passes.
    ''' </summary>
    Public Const G_MAX_NUD_TEIFUKU As Integer = 300000
    ''' <summary>
    ''' Floor for both decoded times; a stored code below 70 gives less than 700 and is rejected.
    ''' </summary>
    Public Const G_MIN_NUD As Integer = 700

    ''' <summary>
    ''' Read image of 301 bytes, of which EEPtoIntSet reads indices 0 to 216, with the first
    ''' settings byte at index 0.
    ''' </summary>
    Public tmpEEPRD(300) As Byte
    ''' <summary>
    ''' Write image with indices 0 to G_EEP_MAX_NUM (218 bytes); IntSettoEEP stores G_EEP_MAX_NUM
    ''' itself in byte 0 and the settings in bytes 1 to 217, one place later than in tmpEEPRD.
    ''' </summary>
    Public tmpEEPWD(G_EEP_MAX_NUM) As Byte
    Public tmpEEPRNo As Byte
    ''' <summary>
    ''' Each of these values has an _old twin of the same shape; tmpSettenInputMsg and its twin each
    ''' hold 9 strings, indices 0 to 8.
    ''' </summary>
    Public tmpSyozaiti As String
    Public tmpSyozaiti_old As String
    Public tmpKeihouOnHd As String
    Public tmpKeihouOnHd_old As String
    Public tmpKeihouOffHd As String
    Public tmpKeihouOffHd_old As String
    Public tmpSettenInputMsg(8) As String
    Public tmpSettenInputMsg_old(8) As String

    '*****************************************************************
    '**
    '** 機能 : エラーメッセージ定義
    '**
    '*****************************************************************
    Public Const G_NOCOMNO_MESS As String = "COMポートが選択されていません"
    Public Const G_NOTELNO_MESS As String = "通報先の電話番号が設定されていません。OKをクリックしてやり直してください"
    Public Const G_ORDERTELNO_MESS As String = "通報先が1から順に設定されていません。OKをクリックしてやり直してください"
    ''' <summary>
    ''' The forbidden * and # are two of the symbols that TeltoB packs as nibbles &amp;HA and
    ''' &amp;HB.
    ''' </summary>
    Public Const G_MARKTELNO_MESS As String = "ダイヤル回線の電話番号には[*]、[#]は使用できません。OKをクリックしてやり直してください"
    Public Const G_NOTUUHOCHK_MESS As String = "音声通報先に警報の指定がありません。OKをクリックしてやり直してください"
    Public Const G_NOTUUHOCHKSMS_MESS As String = "SMS通報先に警報の指定がありません。OKをクリックしてやり直してください"
    ''' <summary>
    ''' This and the next message begin with の, so they read as the end of a sentence whose subject
    ''' is placed in front of them.
    ''' </summary>
    Public Const G_NOTSMSMESS_MESS As String = "のメッセージ文がありません。OKをクリックしてやり直してください"
    Public Const G_NGSMSMESS_MESS As String = "のメッセージ文に使用できない文字があります。OKをクリックしてやり直してください"
    Public Const G_NOTEIKITIME_MESS As String = "SMS定期通報時刻が設定されていません。OKをクリックしてやり直してください"
    ''' <summary>
    ''' IntSettoEEP stores intSMSTeikiJikan as a single byte, so the 240 limit also keeps it within
    ''' 0 to 255.
    ''' </summary>
    Public Const G_NGTEIKITIME_MESS As String = "SMS定期通報時刻がなし～240で設定されていません。OKをクリックしてやり直してください"
    Public Const G_NOSMSTEJYUN_MESS As String = "SMS通報手順が設定されていません。OKをクリックしてやり直してください"
    Public Const G_NOSMSCENTORNUM_MESS As String = "SMSセンター番号が設定されていません。OKをクリックしてやり直してください"
    Public Const G_NOMAILSIKIBETUCODE_MESS As String = "メール送信システム識別コードが設定されていません。OKをクリックしてやり直してください"
    ''' <summary>
    ''' The three digits match the three bytes, 215 to 217, that IntSettoEEP writes for
    ''' strMailSikibetuCode.
    ''' </summary>
    Public Const G_NGMAILSIKIBETUCODE_MESS As String = "メール送信システム識別コードが3桁で設定されていません。OKをクリックしてやり直してください"
    Public Const G_NOMAILTEJYUN_MESS As String = "メール送信システム通報手順が設定されていません。OKをクリックしてやり直してください"
    Public Const G_NOMAILCENTORNUM_MESS As String = "メール送信システムセンター番号が設定されていません。OKをクリックしてやり直してください"

    '*****************************************************************
    '**
    '** 機能 : 通信エラーメッセージ定義
    '**
    '*****************************************************************
    Public Const G_TUUSINFRR_MESS As String = "読み込みできませんでした。" & vbCrLf & _
                                              "本体に設定がしていない、または本体との通信が正しく完了しなかったことが原因です。" & vbCrLf & _
                                              "[OK]ボタンをクリックしてください。"



    '*****************************************************************
    '**
    '** 名称 : G_CheckComm　    
    '** 機能 : ポート一覧に指定のポート番号があるか調べる関数
    '** 
    '** 入力 Data1: intCommCh　ポート番号
    '**      Data2: comList　ポート名一覧
    '** 出力 Data1: G_CheckComm　見つかった場合TRUE
    '**
    '** 備考 :
    '*****************************************************************
    Public Function G_CheckComm(ByVal intCommCh As Short, ByVal comList() As String) As Boolean

        ' Returns True only when "COM" & intCommCh exactly equals one of comList's entries; for
        ' example, 3 matches "COM3" but not "com3" or "COM03". Only indices 0 to G_COMM_MAX_NUM
        ' (the first ten entries) are searched, so a port listed later counts as absent. A
        ' zero-length list has UBound -1, so the loop never runs and the result stays False.
        Dim intIndex As Integer
        Dim intMax As Integer

        G_CheckComm = False

        intMax = UBound(comList)

        For intIndex = 0 To intMax
            If intIndex > G_COMM_MAX_NUM Then
                Exit For
            End If

            If comList(intIndex) = "COM" & intCommCh Then
                G_CheckComm = True
                Exit For
            End If
        Next

    End Function

    '*****************************************************************
    '**
    '** 関数名称: ToAscii2　
    '** 機能:     バイト型数値を2桁アスキーコードに変換する
    '**
    '** 戻り値:
    '** 引数:     src 数値データ
    '**           desU 変換したアスキー(上位)
    '**           desL 変換したアスキー(下位)
    '** 機能説明:
    '**
    '**
    '*****************************************************************
    Public Sub ToAscii2(ByVal src As Byte, ByRef desU As Byte, ByRef desL As Byte)
        ' Splits src into two nibbles and turns each into an uppercase hex digit. OR with &H30
        ' maps 0-9 to "0"-"9", and 10-15 land on &H3A-&H3F, which the +7 moves to "A"-"F".
        ' Example: src &HAB gives a low digit of &H3B+7=&H42 ("B") and a high digit of &H3A+7=&H41
        ' ("A"), so desU is "A" and desL is "B".
        Dim tmp As Byte

        ' 下位4ビット抜出し
        tmp = src And &HF

        ' 下位桁作成
        desL = tmp Or &H30

        If desL > &H39 Then
            desL = desL + 7
        End If

        ' 上位4ビット抜出し
        tmp = src >> 4

        ' 上位桁作成
        desU = tmp Or &H30

        If desU > &H39 Then
            desU = desU + 7
        End If

    End Sub

    '*****************************************************************
    '**
    '** 名称 : ToHex2    
    '** 機能 : アスキー文字から数値の変換する
    '** 
    '** 入力 Data1: var:変換するべきアスキー文字
    '**              　    
    '** 出力      :  戻り値 数値が変換できたらTrue
    '** 備考 :
    '*****************************************************************
    Function ToHex2(ByVal srcU As Byte, ByVal srcL As Byte, ByRef des As Byte) As Boolean
        ' Reverses ToAscii2. If either input is &HFF it returns False and leaves des untouched.
        ' Otherwise any letter above "9" is lowered by 7 so that its low nibble equals its digit
        ' value, and the Byte shift keeps only the low four bits of the high digit. Example: "A"
        ' (&H41 to &H3A, shifted to &HA0) with "5" (&H35, low nibble 5) gives &HA5. Other bytes
        ' are not rejected; lowercase "a" (&H61 to &H5A) also yields 10.
        Dim tmpU As Byte
        Dim tmpL As Byte

        If srcU = &HFF Or srcL = &HFF Then
            ToHex2 = False
        Else
            ToHex2 = True
            ' 変換上位桁処理
            If srcU > &H39 Then
                srcU = srcU - 7
            End If

            ' 上位4ビット作成
            tmpU = srcU << 4

            ' 変換下位桁処理
            If srcL > &H39 Then
                srcL = srcL - 7
            End If

            ' 下位4ビット抜出し
            tmpL = srcL And &HF

            ' 上位ビット下位ビット作成
            des = tmpU Or tmpL
        End If

    End Function

    ''*****************************************************************
    ''**
    ''** 名称 : ChgTelMark    
    ''** 機能 : 通常16進数値を電話番号記号に変換して返す
    ''** 
    ''** 入力 Data1: src　変換するべき値 
    ''** 備考 :
    ''*****************************************************************
    Private Function ChgTelMark(ByVal src As Byte) As Byte
        ' Maps one EEPROM nibble to a phone-number character. &HA, &HB and &HC become "*", "#" and
        ' ",", undoing TeltoB's replacement of those characters with Chr(10), Chr(11) and Chr(12).
        ' Every other value is ORed with &H30, so 0-9 become "0"-"9". The decoding loops stop at
        ' nibble &HF before calling this function.
        ChgTelMark = src

        Select Case src
            Case &HA
                ChgTelMark = &H2A   '&HA->"*"に変換(EEPROM->本体用ToInst)
            Case &HB
                ChgTelMark = &H23   '&HB->"#"に変換(EEPROM->本体用ToInst)
            Case &HC
                ChgTelMark = &H2C   '&HC->","に変換(EEPROM->本体用ToInst)
            Case Else
                ChgTelMark = ChgTelMark Or &H30   '(EEPROM->本体用ToInst)
        End Select

    End Function

    ''*****************************************************************
    ''**
    ''** 名称 : ChgTejyunMark    
    ''** 機能 :通報手順記号に変換して返す
    ''** 
    ''** 入力 Data1: src　変換するべき値 
    ''**　    
    ''** 備考 :
    ''*****************************************************************
    Private Function ChgTejyunMark(ByVal src As Byte) As Byte

        ' Does the same for a notification-procedure character: &HB becomes "#" and &HD becomes
        ' "D", matching TejyuntoB's Chr(11) and Chr(13). Other values get &H30 ORed in, so here
        ' &HA and &HC come out as ":" and "<", not "*" and ",".
        ChgTejyunMark = src

        Select Case src
            Case &HB
                ChgTejyunMark = &H23   '&HB->"#"に変換(EEPROM->本体用ToInst)
            Case &HD
                ChgTejyunMark = &H44   '&HD->"D"に変換(EEPROM->本体用ToInst)
            Case Else
                ChgTejyunMark = ChgTejyunMark Or &H30   '(EEPROM->本体用ToInst)
        End Select
    End Function

    ''*****************************************************************
    ''**
    ''** 名称 : BToTel    
    ''** 機能 :  EEPROM to　本体　（バイナリ―）-> （パソコン）
    ''** 
    ''** 入力 Data1: srcB　電話番号に変換するべき本体の値 
    ''**　    
    ''** 備考 : 　戻り値　stringで返す
    ''*****************************************************************
    Function BToTel(ByVal srcB() As Byte) As String
        ' Unpacks up to 12 bytes of srcB into at most 24 characters through ChgTelMark, two
        ' nibbles per byte with the high nibble first. The first nibble equal to &HF ends the
        ' number, matching the &HF padding and &HFF filler that TeltoB writes. js tracks the last
        ' character produced, so the result is exactly js+1 characters long. Example: {&H03, &H1F,
        ' ...} yields "0", "3", "1", then stops on the F and returns "031". srcB needs 12 elements
        ' unless a terminator comes earlier.
        Dim cnt As Integer
        Dim js As Integer
        Dim cal As Byte
        Dim temp_str(23) As Byte 'ret(23+1)
        Dim ret() As Byte

        js = -1
        cnt = 0
        Do
            cal = srcB(cnt) And &HF0
            If &HF0 = cal Then
                Exit Do
            Else
                cal >>= 4
                temp_str(cnt * 2) = ChgTelMark(cal)
                js = cnt * 2
            End If
            cal = srcB(cnt) And &HF
            If &HF = cal Then
                Exit Do
            Else
                temp_str(cnt * 2 + 1) = ChgTelMark(cal)
                js = cnt * 2 + 1
            End If
            cnt += 1
        Loop While cnt <= (12 - 1)

        ' The very first nibble was &HF, so the field is empty.
        If js = -1 Then
            Return ""
        Else
            ' Copies only the filled part; the slots of temp_str beyond js are still zero and
            ' would otherwise come out as NUL characters.
            ReDim ret(js)
            For cnt = 0 To js
                ret(cnt) = temp_str(cnt)
            Next
            Return System.Text.Encoding.ASCII.GetString(ret)
        End If
    End Function

    ''*****************************************************************
    ''**
    ''** 名称 : BToTelHead    
    ''** 機能 : EEPROM　to　本体　（バイナリ―）-> （パソコン）
    ''** 
    ''** 入力 Data1: srcB　電話番号に変換するべき本体の値 
    ''**　    
    ''** 備考 : 　戻り値　stringで返す　四桁の場合
    ''*****************************************************************
    Function BToTelHead(ByVal srcB() As Byte) As String
        ' Unpacks like BToTel but reads at most 4 bytes (8 digits) and maps no symbols: every
        ' nibble is just ORed with &H30, so &HA to &HE come out as ":" to ">". The layout is the
        ' 4-byte one that TelHeadtoB writes.
        Dim cnt As Integer
        Dim js As Integer
        Dim cal As Byte
        Dim temp_str(7) As Byte '(8 - 1)
        Dim ret() As Byte

        js = -1

        cnt = 0
        Do
            cal = srcB(cnt) And &HF0
            If &HF0 = cal Then
                Exit Do
            Else
                cal >>= 4
                temp_str(cnt * 2) = cal Or &H30
                js = cnt * 2
            End If
            cal = srcB(cnt) And &HF
            If cal = &HF Then
                Exit Do
            Else
                temp_str(cnt * 2 + 1) = cal Or &H30
                js = cnt * 2 + 1
            End If
            cnt += 1
        Loop While cnt <= (4 - 1)

        If js = -1 Then
            Return ""
        Else
            ReDim ret(js)
            For cnt = 0 To js
                ret(cnt) = temp_str(cnt)
            Next
            Return System.Text.Encoding.ASCII.GetString(ret)
        End If
    End Function

    ''*****************************************************************
    ''**
    ''** 名称 : BToTejyun    
    ''** 機能 : EEPROM　to　本体　（バイナリ―）-> （パソコン）
    ''** 
    ''** 入力 Data1: srcB　通報手順に変換するべき本体の値 
    ''**　    
    ''** 備考 : 　戻り値　stringで返す  通報手順
    ''*****************************************************************
    Function BToTejyun(ByVal srcB() As Byte) As String
        ' Unpacks up to 10 bytes (20 characters) of a notification procedure through
        ' ChgTejyunMark, stopping at the first &HF nibble, which is the layout TejyuntoB writes.
        ' Example: {&HB1, &H2D, &HFF, ...} gives "#", "1", "2", "D" and returns "#12D".
        Dim cnt As Integer
        Dim js As Integer
        Dim cal As Byte
        Dim temp_str(20 - 1) As Byte
        Dim ret() As Byte

        js = -1

        cnt = 0
        Do
            cal = srcB(cnt) And &HF0
            If &HF0 = cal Then
                Exit Do
            Else
                cal = cal >> 4
                temp_str(cnt * 2) = ChgTejyunMark(cal)
                js = cnt * 2
            End If
            cal = srcB(cnt) And &HF
            If cal = &HF Then
                Exit Do
            Else
                temp_str(cnt * 2 + 1) = ChgTejyunMark(cal)
                js = cnt * 2 + 1
            End If
            cnt += 1
        Loop While cnt <= (10 - 1)

        If js = -1 Then
            Return ""
        Else
            ReDim ret(js)
            For cnt = 0 To js
                ret(cnt) = temp_str(cnt)
            Next
            Return System.Text.Encoding.ASCII.GetString(ret)
        End If


    End Function

    ''*****************************************************************
    ''**
    ''** 名称 : BToCentorNum    
    ''** 機能 : EEPROM　to　本体　（バイナリ―）-> （パソコン）
    ''** 
    ''** 入力 Data1: srcB　センター番号に変換するべき本体の値 
    ''**　    
    ''** 備考 : 　戻り値　stringで返す  センター番号
    ''*****************************************************************
    Function BToCentorNum(ByVal srcB() As Byte) As String
        ' Decodes a centre number exactly as BToTel does, turning 12 bytes into at most 24
        ' characters through ChgTelMark; this mirrors CentorNumtoB.
        Dim cnt As Integer
        Dim js As Integer
        Dim cal As Byte
        Dim temp_str(24 - 1) As Byte
        Dim ret() As Byte

        js = -1
        cnt = 0
        Do
            cal = srcB(cnt) And &HF0
            If &HF0 = cal Then
                Exit Do
            Else
                cal = cal >> 4
                temp_str(cnt * 2) = ChgTelMark(cal)
                js = cnt * 2
            End If

            cal = srcB(cnt) And &HF
            If cal = &HF Then
                Exit Do
            Else
                temp_str(cnt * 2 + 1) = ChgTelMark(cal)
                js = cnt * 2 + 1
            End If
            cnt += 1
        Loop While cnt <= (12 - 1)

        If js = -1 Then
            Return ""
        Else
            ReDim ret(js)
            For cnt = 0 To js
                ret(cnt) = temp_str(cnt)
            Next
            Return System.Text.Encoding.ASCII.GetString(ret)
        End If


    End Function

    ''*****************************************************************
    ''**
    ''** 名称 : EEPtoIntSet    
    ''** 機能 :  読み込んだEEPROM値を本体の値に設定する
    ''** 
    ''** 備考 : EEPROM -> 一部本体
    ''*****************************************************************
    Public Sub EEPtoIntSet()
        ' Decodes tmpEEPRD into udtWL110A20NowCfg at fixed offsets. Bytes 0 and 1 are flags, 2 is
        ' intSettenType, 3 is intSMSTeikiJikan, 4-11 are four chat times and 12-13 the power-cut
        ' time. Bytes 14-25 hold twelve 6-bit masks, nibble-packed strings follow from 26, and
        ' 214-216 hold the mail code. Each offset is one lower than where IntSettoEEP writes the
        ' same field in tmpEEPWD. tmpEEPRD must be filled before this runs.
        Dim cnt As Integer
        Dim js As Integer
        Dim tmpB As Byte
        Dim chBuf As Byte
        Dim i As Integer
        Dim intCode As Integer
        Dim intTime As Integer

        ' In byte 0, bit0 selects dial type 0, otherwise bit1 selects 2, otherwise the type is 1.
        ' Bit2 gives blnKidou60Sec, bit4 intOnseiEnd and bit7 blnSMSKobetuKaijo. Bits 3, 5 and 6
        ' are not read back, because IntSettoEEP derives them from the stored numbers.
        chBuf = tmpEEPRD(0)

        If (chBuf And &H1) Then
            udtWL110A20NowCfg.intDialType = 0   'PB
        Else
            If (chBuf And &H2) Then
                udtWL110A20NowCfg.intDialType = 2   'ODD
            Else
                udtWL110A20NowCfg.intDialType = 1   'PPS
            End If
        End If
        If chBuf And &H4 Then
            udtWL110A20NowCfg.blnKidou60Sec = True
        Else
            udtWL110A20NowCfg.blnKidou60Sec = False
        End If
        If chBuf And &H10 Then
            udtWL110A20NowCfg.intOnseiEnd = 1   'DOUONLY
        Else
            udtWL110A20NowCfg.intOnseiEnd = 0   'NORMAL
        End If
        If chBuf And &H80 Then
            udtWL110A20NowCfg.blnSMSKobetuKaijo = True
        Else
            udtWL110A20NowCfg.blnSMSKobetuKaijo = False
        End If

        ' Byte 1 holds the mail flags in bits 1-3; bits 0 and 4 are derived on write and ignored
        ' here.
        chBuf = tmpEEPRD(1)
        If chBuf And &H2 Then
            udtWL110A20NowCfg.blnMailSiyou = True
        Else
            udtWL110A20NowCfg.blnMailSiyou = False
        End If
        If chBuf And &H4 Then
            udtWL110A20NowCfg.blnMailKobetuKaijo = True
        Else
            udtWL110A20NowCfg.blnMailKobetuKaijo = False
        End If
        If chBuf And &H8 Then
            udtWL110A20NowCfg.blnMailZenKaijo = True
        Else
            udtWL110A20NowCfg.blnMailZenKaijo = False
        End If

        ' Bits 0-3 of byte 2 set intSettenType(1) to (4): a set bit gives 1 and a clear bit 0,
        ' while tmpB walks through 1, 2, 4, 8.
        tmpB = 1
        For i = 1 To 4
            chBuf = tmpEEPRD(2) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.intSettenType(i) = 1
            Else
                udtWL110A20NowCfg.intSettenType(i) = 0
            End If
            tmpB = tmpB << 1
        Next

        ' Taken as the raw byte, so 0 to 255.
        udtWL110A20NowCfg.intSMSTeikiJikan = tmpEEPRD(3)


        ' Reads four big-endian 16-bit codes at 4-5, 6-7, 8-9 and 10-11, each multiplied by 10.
        ' cnt is stepped once more inside the body, so the body runs for cnt 0, 2, 4, 6, and
        ' (cnt+1)\2 after that step gives indices 1 to 4. Example: bytes &H01, &H2C give 300,
        ' stored as 3000. A value outside G_MIN_NUD to G_MAX_NUD is skipped, and the previous
        ' lngChatTime entry stays.
        For cnt = 0 To 7
            intCode = tmpEEPRD(4 + cnt) * 256
            cnt += 1
            intCode += tmpEEPRD(4 + cnt)
            intTime = intCode * 10
            If intTime <= G_MAX_NUD And intTime >= G_MIN_NUD Then
                'オーバーフロ対策or設定時間範囲内なら、formに表示
                udtWL110A20NowCfg.lngChatTime((cnt + 1) \ 2) = intTime
            End If
        Next

        ' The power-cut time uses the same encoding at 12-13 but the lower ceiling
        ' G_MAX_NUD_TEIFUKU; for example, code 30001 gives 300010 and is ignored.
        intCode = tmpEEPRD(4 + 8) * 256
        intCode += tmpEEPRD(4 + 9)
        intTime = intCode * 10
        If intTime <= G_MAX_NUD_TEIFUKU And intTime >= G_MIN_NUD Then
            'オーバーフロ対策or設定時間範囲内なら、formに表示
            udtWL110A20NowCfg.lngPowerCutTime = intTime
        End If

        ' Bytes 14 to 25 each carry six flags in bits 0-5 for entries 1 to 6 of one Boolean array;
        ' bits 6 and 7 are never examined.
        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(14) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnIN1(i) = True
            Else
                udtWL110A20NowCfg.blnIN1(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(15) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnIN2(i) = True
            Else
                udtWL110A20NowCfg.blnIN2(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(16) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnIN3(i) = True
            Else
                udtWL110A20NowCfg.blnIN3(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(17) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnIN4(i) = True
            Else
                udtWL110A20NowCfg.blnIN4(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(18) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnZenkaijo(i) = True
            Else
                udtWL110A20NowCfg.blnZenkaijo(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(19) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnTeihuku(i) = True
            Else
                udtWL110A20NowCfg.blnTeihuku(i) = False
            End If

            tmpB = tmpB << 1
        Next

        ' Bytes 20 to 25 fill the SMS-side arrays, in the same order in which IntSettoEEP writes
        ' them to 21-26.
        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(20) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnINSMS1(i) = True
            Else
                udtWL110A20NowCfg.blnINSMS1(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(21) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnINSMS2(i) = True
            Else
                udtWL110A20NowCfg.blnINSMS2(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(22) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnINSMS3(i) = True
            Else
                udtWL110A20NowCfg.blnINSMS3(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(23) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnINSMS4(i) = True
            Else
                udtWL110A20NowCfg.blnINSMS4(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(24) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnTeihukuSMS(i) = True
            Else
                udtWL110A20NowCfg.blnTeihukuSMS(i) = False
            End If

            tmpB = tmpB << 1
        Next

        tmpB = 1
        For i = 1 To 6
            chBuf = tmpEEPRD(25) And tmpB
            If chBuf = tmpB Then
                udtWL110A20NowCfg.blnTeikiSMS(i) = True
            Else
                udtWL110A20NowCfg.blnTeikiSMS(i) = False
            End If

            tmpB = tmpB << 1
        Next

        ' Six 12-byte phone numbers at 26-97 go to strTelNumb(1) to (6); tmpChar is fully refilled
        ' for each one, so no byte carries over between numbers.
        Dim tmpChar(12 - 1) As Byte
        For cnt = 0 To 5
            For js = 0 To (12 - 1)
                tmpChar(js) = tmpEEPRD(26 + js + cnt * 12)
            Next
            udtWL110A20NowCfg.strTelNumb(cnt + 1) = BToTel(tmpChar)

        Next cnt

        ' ReDim Preserve cuts tmpChar to the 10 elements BToTejyun reads, which are then filled
        ' from 98-107.
        ReDim Preserve tmpChar(10 - 1)
        For cnt = 0 To (10 - 1)
            tmpChar(cnt) = tmpEEPRD(98 + cnt)
        Next cnt
        udtWL110A20NowCfg.strSMSTuuhouTejyun = BToTejyun(tmpChar)

        'SMSセンター用入れ物
        ReDim Preserve tmpChar(12 - 1)
        ' tmpChar has been restored to 12 elements for the SMS centre number at 108-119; all 12
        ' are overwritten, so nothing kept by Preserve reaches the result.
        For cnt = 0 To 11
            tmpChar(cnt) = tmpEEPRD(108 + cnt)
        Next cnt

        udtWL110A20NowCfg.strSMSCentorNum = BToCentorNum(tmpChar)

        ' The SMS numbers at 120-191 fill strTelNumbSMS(1) to (6).
        For cnt = 0 To 5
            For js = 0 To (12 - 1)
                tmpChar(js) = tmpEEPRD(120 + js + cnt * 12)
            Next
            udtWL110A20NowCfg.strTelNumbSMS(cnt + 1) = BToTel(tmpChar)
        Next cnt

        'メール用
        ReDim Preserve tmpChar(10 - 1)
        ' The mail procedure at 192-201 and the mail centre number at 202-213 use the same layouts
        ' as their SMS counterparts.
        For cnt = 0 To (10 - 1)
            tmpChar(cnt) = tmpEEPRD(192 + cnt)
        Next cnt
        udtWL110A20NowCfg.strMailTuuhouTejyun = BToTejyun(tmpChar)

        ReDim Preserve tmpChar(12 - 1)
        For cnt = 0 To 11
            tmpChar(cnt) = tmpEEPRD(202 + cnt)
        Next cnt

        udtWL110A20NowCfg.strMailCentorNum = BToCentorNum(tmpChar)

        ' The last three bytes, 214-216, are passed to ChgFreewordToCode as a 3-element array to
        ' produce strMailSikibetuCode.
        ReDim Preserve tmpChar(3 - 1)
        For cnt = 0 To 2
            tmpChar(cnt) = tmpEEPRD(214 + cnt)
        Next cnt


        udtWL110A20NowCfg.strMailSikibetuCode = ChgFreewordToCode(tmpChar)

    End Sub

    ''*****************************************************************
    ''**
    ''** 名称 : TeltoB    
    ''** 機能 : パソコン　to　本体　TEL文字列 -> （バイナリ―）
    ''** 
    ''** 入力 Data1: tmpB　CHARデータ
    ''**　     Data2: s stringデータ
    ''** 備考 :  電話番号文字列を一つずつCHAR化する EEPROM書き込みのため
    ''*****************************************************************
    Public Sub TeltoB(ByRef tmpB() As Byte, ByVal s As String)
        ' Packs a phone number into exactly 12 bytes of tmpB, two characters per byte with the
        ' high nibble first, keeping only each character's low four bits. "*", "#" and "," are
        ' first replaced by Chr(10), Chr(11) and Chr(12) so that their nibbles become &HA, &HB and
        ' &HC. An odd length leaves &HF in the last low nibble, and every later byte is &HFF.
        ' Example: "03*1" gives &H03, &HA1 and ten &HFF; "123" gives &H12, &H3F, then &HFF.
        ' Characters past the 24th are dropped.
        Dim cnt As Integer
        Dim Work As Byte
        Dim buf As Byte
        Dim temp() As Byte

        s = Replace(s, "*", Chr(10))
        s = Replace(s, "#", Chr(11))
        s = Replace(s, ",", Chr(12))

        ' Replace returns Nothing for an empty or Nothing input, so this step turns both into "",
        ' which GetBytes makes empty and the loop then fills as twelve &HFF bytes.
        If s Is Nothing Then
            s = ""
        End If
        temp = System.Text.Encoding.ASCII.GetBytes(s)
        cnt = 0
        Do
            ' cnt*2 is the index of the character that becomes the high nibble of output byte cnt.
            If cnt * 2 <= temp.Length - 1 Then
                Work = temp(cnt * 2) And &HF
                Work <<= 4
                If (cnt * 2 + 1) <= temp.Length - 1 Then
                    buf = temp(cnt * 2 + 1) And &HF
                Else
                    buf = &HF
                End If
                Work = Work Or buf
                tmpB(cnt) = Work
            Else
                tmpB(cnt) = &HFF
            End If

            cnt += 1
        Loop While cnt <= 11

    End Sub

    ''*****************************************************************
    ''**
    ''** 名称 : TelHeadtoB    
    ''** 機能 : パソコン　to　本体　TEL文字列 -> （バイナリ―）
    ''** 
    ''** 入力 Data1: tmpB　CHARデータ
    ''**　     Data2: s stringデータ
    ''** 備考 :  電話番号文字列を一つずつCHAR化する EEPROM書き込みのため
    ''*****************************************************************
    Public Sub TelHeadtoB(ByRef tmpB() As Byte, ByVal s As String)
        ' Packs like TeltoB but into a 4-byte field (up to 8 characters), with no symbol
        ' replacement and no Nothing check, so s must be a real string; each character keeps only
        ' its low nibble.
        Dim cnt As Integer
        Dim Work As Byte
        Dim buf As Byte
        Dim temp() As Byte

        temp = System.Text.Encoding.ASCII.GetBytes(s)
        cnt = 0
        Do
            If cnt * 2 <= temp.Length - 1 Then
                Work = temp(cnt * 2) And &HF
                Work <<= 4
                If (cnt * 2 + 1) <= temp.Length - 1 Then
                    buf = temp(cnt * 2 + 1) And &HF
                Else
                    buf = &HF
                End If
                Work = Work Or buf
                tmpB(cnt) = Work
            Else
                tmpB(cnt) = &HFF
            End If
            cnt += 1
        Loop While cnt <= 3
    End Sub
    ''*****************************************************************
    ''**
    ''** 名称 : TejyuntoB    
    ''** 機能 : パソコン　to　本体　通報手順文字列 -> （バイナリ―）
    ''** 
    ''** 入力 Data1: tmpB　CHARデータ
    ''**　     Data2: s stringデータ
    ''** 備考 :  通報文字列を一つずつCHAR化する EEPROM書き込みのため
    ''*****************************************************************
    Public Sub TejyuntoB(ByRef tmpB() As Byte, ByVal s As String)
        ' Packs a notification procedure into exactly 10 bytes, up to 20 characters. "#" and "D"
        ' become Chr(11) and Chr(13), nibbles &HB and &HD, which ChgTejyunMark maps back. Only
        ' uppercase D is replaced, so any other letter keeps just its low nibble. Example: "#12D"
        ' gives &HB1, &H2D and eight &HFF.
        Dim cnt As Integer
        Dim Work As Byte
        Dim buf As Byte
        Dim temp() As Byte

        s = Replace(s, "#", Chr(11))
        s = Replace(s, "D", Chr(13))

        If s Is Nothing Then
            s = ""
        End If
        temp = System.Text.Encoding.ASCII.GetBytes(s)
        cnt = 0
        Do
            If cnt * 2 <= temp.Length - 1 Then
                Work = temp(cnt * 2) And &HF
                Work <<= 4
                If (cnt * 2 + 1) <= temp.Length - 1 Then
                    buf = temp(cnt * 2 + 1) And &HF
                Else
                    buf = &HF
                End If
                Work = Work Or buf
                tmpB(cnt) = Work
            Else
                tmpB(cnt) = &HFF
            End If

            cnt += 1
        Loop While cnt <= 9
    End Sub

    ''*****************************************************************
    ''**
    ''** 名称 : CentorNumtoB    
    ''** 機能 : パソコン　to　本体　センター番号文字列 -> （バイナリ―）
    ''** 
    ''** 入力 Data1: tmpB　CHARデータ
    ''**　     Data2: s stringデータ
    ''** 備考 :  センター番号文字列を一つずつCHAR化する EEPROM書き込みのため
    ''*****************************************************************
    Public Sub CentorNumtoB(ByRef tmpB() As Byte, ByVal s As String)
        ' Packs the same way as TeltoB, producing the 12 bytes that BToCentorNum decodes.
        Dim cnt As Integer
        Dim Work As Byte
        Dim buf As Byte
        Dim temp() As Byte

        s = Replace(s, "*", Chr(10))
        s = Replace(s, "#", Chr(11))
        s = Replace(s, ",", Chr(12))

        If s Is Nothing Then
            s = ""
        End If
        temp = System.Text.Encoding.ASCII.GetBytes(s)
        cnt = 0
        Do
            If cnt * 2 <= temp.Length - 1 Then
                Work = temp(cnt * 2) And &HF
                Work <<= 4
                If (cnt * 2 + 1) <= temp.Length - 1 Then
                    buf = temp(cnt * 2 + 1) And &HF
                Else
                    buf = &HF
                End If
                Work = Work Or buf
                tmpB(cnt) = Work
            Else
                tmpB(cnt) = &HFF
            End If
            cnt += 1
        Loop While cnt <= 11
    End Sub
    ''*****************************************************************
    ''**
    ''** 名称 : IntSettoEEP    
    ''** 機能 : 本体のデータをEEPROMに設定する
    ''**  
    ''** 備考 :  EEPROM書き込みのため
    ''*****************************************************************
    Public Sub IntSettoEEP()
        ' Builds the 218-byte write image tmpEEPWD from udtWL110A20NowCfg, with G_EEP_MAX_NUM in
        ' byte 0 and the fields in EEPtoIntSet's order, each one index higher. Several flag bits
        ' are computed from whether numbers are filled in rather than copied from a field. Every
        ' byte from 0 to 217 is assigned, so nothing from an earlier call survives.
        Dim i As Integer
        Dim j As Integer
        Dim tmpI As Integer
        Dim tmpB As Byte
        Dim chBuf As Byte
        'EEPROMデータ先頭は自分のアドレスフィル
        tmpEEPWD(0) = G_EEP_MAX_NUM
        'EEPROM保管：0h
        chBuf = &H0
        ' intDialType 0 sets bit0, 2 sets bit1, and 1 or any other value sets neither; EEPtoIntSet
        ' reads a byte with neither bit set as type 1.
        If udtWL110A20NowCfg.intDialType = 0 Then
            chBuf = chBuf Or &H1 'PB回線なら。
        Else
            If udtWL110A20NowCfg.intDialType = 2 Then
                chBuf = chBuf Or &H2 'ODD回線なら。

            End If
        End If

        If udtWL110A20NowCfg.blnKidou60Sec = True Then
            chBuf = chBuf Or &H4 '起動待ち
        End If
        ' Bit3 is set when at least one strTelNumb entry is non-empty, bit5 when a non-empty entry
        ' also has blnZenkaijo, and bit6 when any strTelNumbSMS entry is non-empty; these loops
        ' run from index 1 up to each array's upper bound.
        For i = 1 To (UBound(udtWL110A20NowCfg.strTelNumb))
            If (udtWL110A20NowCfg.strTelNumb(i) <> "") Then
                chBuf = chBuf Or &H8
                Exit For
            End If
        Next i

        If udtWL110A20NowCfg.intOnseiEnd = 1 Then
            chBuf = chBuf Or &H10
        End If
        For i = 1 To (UBound(udtWL110A20NowCfg.strTelNumb))
            If (udtWL110A20NowCfg.strTelNumb(i) <> "" And udtWL110A20NowCfg.blnZenkaijo(i)) Then

                chBuf = chBuf Or &H20
                Exit For
            End If
        Next i
        For i = 1 To (UBound(udtWL110A20NowCfg.strTelNumbSMS))
            If (udtWL110A20NowCfg.strTelNumbSMS(i) <> "") Then

                chBuf = chBuf Or &H40
                Exit For
            End If
        Next i

        If udtWL110A20NowCfg.blnSMSKobetuKaijo = True Then
            chBuf = chBuf Or &H80
        End If

        tmpEEPWD(1) = chBuf
        chBuf = &H0
        '1バイト目：01h
        For i = 1 To (UBound(udtWL110A20NowCfg.strTelNumbSMS))
            ' In byte 2, bit0 means that some SMS entry is both filled in and has blnTeikiSMS.
            If (udtWL110A20NowCfg.strTelNumbSMS(i) <> "" And udtWL110A20NowCfg.blnTeikiSMS(i) = True) Then
                chBuf = chBuf Or &H1
                Exit For
            End If
        Next i

        If udtWL110A20NowCfg.blnMailSiyou = True Then
            chBuf = chBuf Or &H2
        End If

        If udtWL110A20NowCfg.blnMailKobetuKaijo = True Then
            chBuf = chBuf Or &H4
        End If

        If udtWL110A20NowCfg.blnMailZenKaijo = True Then
            chBuf = chBuf Or &H8
        End If
        For i = 1 To (UBound(udtWL110A20NowCfg.strTelNumb))
            ' Bit4 is set if any index has a filled voice number with blnTeihuku or a filled SMS
            ' number with blnTeihukuSMS. strTelNumbSMS is indexed within strTelNumb's bounds, so
            ' it must be at least as long.
            If ((udtWL110A20NowCfg.strTelNumb(i) <> "" And udtWL110A20NowCfg.blnTeihuku(i) = True) OrElse (udtWL110A20NowCfg.strTelNumbSMS(i) <> "" And udtWL110A20NowCfg.blnTeihukuSMS(i) = True)) Then
                chBuf = chBuf Or &H10
                Exit For
            End If
        Next i
        '2バイト目：02h
        tmpEEPWD(2) = chBuf

        '3バイト目：03h
        tmpEEPWD(3) = &H0
        ' Bits 0-3 of byte 3 mirror intSettenType(1) to (4), while tmpI walks through 1, 2, 4, 8.
        tmpI = &H1
        For i = 1 To 4
            If udtWL110A20NowCfg.intSettenType(i) = 1 Then
                tmpEEPWD(3) = tmpEEPWD(3) Or tmpI
            End If
            tmpI = tmpI << 1
        Next

        '4バイト目：04h
        tmpEEPWD(4) = udtWL110A20NowCfg.intSMSTeikiJikan

        '5バイト目から12バイト目：05h-0ch
        For i = 0 To 3
            ' Each chat time is divided by 10 and split big-endian; for example, 3000 gives 300,
            ' stored as &H01 then &H2C. A time up to G_MAX_NUD gives at most 60000, whose high
            ' byte 234 fits in a Byte.
            tmpI = udtWL110A20NowCfg.lngChatTime(i + 1) \ 10
            tmpEEPWD(5 + i * 2) = tmpI \ &H100
            tmpEEPWD(5 + i * 2 + 1) = tmpI Mod &H100


        Next i
        ' Bytes 13-14 hold the power-cut time, split the same way.
        tmpI = udtWL110A20NowCfg.lngPowerCutTime \ 10
        tmpEEPWD(13) = tmpI \ &H100
        tmpEEPWD(14) = tmpI Mod &H100

        ' Bytes 15 to 26 pack the twelve 6-entry Boolean arrays, entry i going to bit i-1, in the
        ' order EEPtoIntSet reads them from 14 to 25.
        tmpB = &H1
        tmpEEPWD(15) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnIN1(i) Then
                tmpEEPWD(15) = tmpEEPWD(15) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(16) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnIN2(i) Then
                tmpEEPWD(16) = tmpEEPWD(16) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(17) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnIN3(i) Then
                tmpEEPWD(17) = tmpEEPWD(17) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(18) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnIN4(i) Then
                tmpEEPWD(18) = tmpEEPWD(18) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(19) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnZenkaijo(i) Then
                tmpEEPWD(19) = tmpEEPWD(19) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(20) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnTeihuku(i) Then
                tmpEEPWD(20) = tmpEEPWD(20) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(21) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnINSMS1(i) Then
                tmpEEPWD(21) = tmpEEPWD(21) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(22) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnINSMS2(i) Then
                tmpEEPWD(22) = tmpEEPWD(22) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(23) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnINSMS3(i) Then
                tmpEEPWD(23) = tmpEEPWD(23) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(24) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnINSMS4(i) Then
                tmpEEPWD(24) = tmpEEPWD(24) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(25) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnTeihukuSMS(i) Then
                tmpEEPWD(25) = tmpEEPWD(25) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        tmpB = &H1
        tmpEEPWD(26) = &H0
        For i = 1 To 6
            If udtWL110A20NowCfg.blnTeikiSMS(i) Then
                tmpEEPWD(26) = tmpEEPWD(26) Or tmpB
            End If
            tmpB = tmpB << 1
        Next

        ' shPhoneNumB is reused for all six numbers; TeltoB rewrites all 12 bytes on each call, so
        ' one number's bytes never leak into the next.
        Dim shPhoneNumB(12 - 1) As Byte
        For i = 0 To 5
            TeltoB(shPhoneNumB, udtWL110A20NowCfg.strTelNumb(i + 1))
            For j = 0 To (12 - 1)
                tmpEEPWD(27 + i * 12 + j) = shPhoneNumB(j)
            Next
        Next i

        ' The SMS procedure goes to 99-108 and the SMS centre number to 109-120.
        Dim shTejyunB(10 - 1) As Byte
        'SMS通報手順
        TejyuntoB(shTejyunB, udtWL110A20NowCfg.strSMSTuuhouTejyun)
        For j = 0 To (10 - 1)
            tmpEEPWD(99 + j) = shTejyunB(j)
        Next

        'SMSセンター用入れ物
        Dim shSMSCentorNumB(12 - 1) As Byte
        CentorNumtoB(shSMSCentorNumB, udtWL110A20NowCfg.strSMSCentorNum)
        For j = 0 To (12 - 1)
            tmpEEPWD(109 + j) = shSMSCentorNumB(j)
        Next

        ' The SMS numbers go to 121-192.
        For i = 0 To 5
            TeltoB(shPhoneNumB, udtWL110A20NowCfg.strTelNumbSMS(i + 1))
            For j = 0 To (12 - 1)
                tmpEEPWD(121 + i * 12 + j) = shPhoneNumB(j)
            Next
        Next i

        'メール用
        ReDim Preserve shTejyunB(10 - 1)
        ' The mail procedure goes to 193-202 and the mail centre number to 203-214, reusing the
        ' buffers sized above.
        TejyuntoB(shTejyunB, udtWL110A20NowCfg.strMailTuuhouTejyun)
        For j = 0 To (10 - 1)
            tmpEEPWD(193 + j) = shTejyunB(j)
        Next

        ReDim Preserve shSMSCentorNumB(12 - 1)
        CentorNumtoB(shSMSCentorNumB, udtWL110A20NowCfg.strMailCentorNum)
        For j = 0 To (12 - 1)
            tmpEEPWD(203 + j) = shSMSCentorNumB(j)
        Next

        Dim shMailSikibetuCodeB(3 - 1) As Byte
        ' The declared 3-element array is replaced by whatever ChgCodeToFreeword returns; the copy
        ' below reads three of its elements into 215-217, the last bytes of tmpEEPWD.
        shMailSikibetuCodeB = ChgCodeToFreeword(udtWL110A20NowCfg.strMailSikibetuCode)

        For j = 0 To (3 - 1)
            tmpEEPWD(215 + j) = shMailSikibetuCodeB(j)
        Next
    End Sub


End Module
