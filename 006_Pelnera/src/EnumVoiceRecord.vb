''' <summary>
''' Byte-backed recording states take the values 0 through 3 in declaration order, so the default
''' zero means 未录音.
''' </summary>
Public Enum EnumVoiceRecordStatus As Byte
    未录音
    开始录音
    正在录音
    结束录音
End Enum

Public Enum EnumVoiceRecordFormat As Integer
    BRI_WAV_FORMAT_DEFAULT      '//使用设备默认的语音编解码标准,即MP3格式
    BRI_WAV_FORMAT_ALAW8K       '//aLaw格式,8K采样频率
    BRI_WAV_FORMAT_ULAW8K       '//uLaw格式,8K采样频率
    BRI_WAV_FORMAT_IMAADPCM8K4B '//Imaadpcm格式,8K采样频率,4bit
    BRI_WAV_FORMAT_PCM8K8B      '//PCM格式,8K采样频率,8bit
    BRI_WAV_FORMAT_PCM8K16B     '//PCM格式,8K采样频率,16bit
    BRI_WAV_FORMAT_MP38K8B      '//MP3格式,8K采样频率,8bit
    BRI_WAV_FORMAT_MP38K16B     '//MP3格式,8K采样频率,16bit
    BRI_WAV_FORMAT_TM8K1B       '//TrueMotionS格式,8K采样频率
    BRI_WAV_FORMAT_GSM6108K     '//GSM610格式,8K采样频率
    ''' <summary>
    ''' The formats above take 0 through 9 in order, and this end marker is pinned at 255, so 10
    ''' through 254 have no member.
    ''' </summary>
    BRI_WAV_FORMAT_END = 255
End Enum
