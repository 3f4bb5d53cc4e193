''' <summary>
''' Holds the unit's settings in one shared object, udtWL110A20NowCfg, which EEPtoIntSet fills from
''' the read image and IntSettoEEP turns back into the write image. Main prints every public field
''' through reflection, and the round-trip test compares them the same way, so both see any field
''' declared here.
''' </summary>
Module mdlCfg

    '*****************************************************************
    '**
    '**　機　能：本体設定値定義
    '**
    '**　備　考：EEPtoIntSet・IntSettoEEP が読み書きする設定値
    '**　　　　　配列は添字1から使う
    '*****************************************************************
    Public Class WL110A20Cfg
        Public intDialType As Integer               '0:PB 1:PPS 2:ODD
        Public blnKidou60Sec As Boolean             '起動待ち60秒
        Public intOnseiEnd As Integer               '0:NORMAL 1:DOUONLY
        Public blnSMSKobetuKaijo As Boolean
        Public blnMailSiyou As Boolean
        Public blnMailKobetuKaijo As Boolean
        Public blnMailZenKaijo As Boolean
        ''' <summary>
        ''' Indices 1 to 4 are used; the tests expect image byte 2 of &amp;H05 to read as {0, 1, 0,
        ''' 1, 0}.
        ''' </summary>
        Public intSettenType(4) As Integer          '接点種別
        Public intSMSTeikiJikan As Integer          'SMS定期通報時刻
        ''' <summary>
        ''' The tests expect each time to be ten times its image word, accepted only from 700 to
        ''' 600000; a word outside that range leaves the old value.
        ''' </summary>
        Public lngChatTime(4) As Long
        ''' <summary>
        ''' Also ten times its image word; the tests show a word above 30000 leaves the old value.
        ''' </summary>
        Public lngPowerCutTime As Long              '停電時間

        '通報先1-6ごとの警報指定
        Public blnIN1(6) As Boolean
        Public blnIN2(6) As Boolean
        Public blnIN3(6) As Boolean
        Public blnIN4(6) As Boolean
        Public blnZenkaijo(6) As Boolean
        Public blnTeihuku(6) As Boolean
        Public blnINSMS1(6) As Boolean
        Public blnINSMS2(6) As Boolean
        Public blnINSMS3(6) As Boolean
        Public blnINSMS4(6) As Boolean
        Public blnTeihukuSMS(6) As Boolean
        Public blnTeikiSMS(6) As Boolean

        ''' <summary>
        ''' Index n is destination n; an empty number is written as all &amp;HFF and reads back as
        ''' "".
        ''' </summary>
        Public strTelNumb(6) As String              '音声通報先電話番号
        Public strTelNumbSMS(6) As String           'SMS通報先電話番号
        Public strSMSTuuhouTejyun As String         'SMS通報手順
        Public strSMSCentorNum As String            'SMSセンター番号
        Public strMailTuuhouTejyun As String        'メール送信システム通報手順
        Public strMailCentorNum As String           'メール送信システムセンター番号
        Public strMailSikibetuCode As String        'メール送信システム識別コード
    End Class

    Public udtWL110A20NowCfg As New WL110A20Cfg     '現在の設定値

End Module
