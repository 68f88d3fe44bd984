Imports CommonDll
Imports NetLibrary

''' <summary>
''' Builds and parses the canonical 44-byte WAV header. Unescape reads the fields at the fixed
''' offsets shown below, and Escape writes them in the same order. Any change to field order or
''' width must be made in both. Both methods store the header they handle in this instance's
''' properties.
''' </summary>
Public Class ClassPCMWavConverter
    ' #   Conversion from PCM file to WAV file and vice versa
    'RIFF WAVE Chunk
    ' The canonical WAVE format starts with the RIFF header:
    '   Offset    Size    Name             Description
    '  0         4     ChunkID          Contains the letters "RIFF" in ASCII form
    '                                (0x52494646 big-endian form).
    '  4         4     ChunkSize        36 + SubChunk2Size, or more precisely:
    '                                4 + (8 + SubChunk1Size) + (8 + SubChunk2Size)
    '                                This is the size of the rest of the chunk 
    '                                following this number.  This is the size of the 
    '                                entire file in bytes minus 8 bytes for the
    '                                two fields not included in this count:
    '                                ChunkID and ChunkSize.
    '  8         4     Format           Contains the letters "WAVE"
    '                                (0x57415645 big-endian form).
    ' /RIFF WAVE Chunk
    Private riffValue As Byte()
    Private file_lenValue As UInt32
    Private waveValue As Byte()
    Private fmtValue As Byte()
    Private NI1Value As UInt32
    Private format_typeValue As UInt16
    Private channelsValue As UInt16
    Private frequencyValue As UInt32
    Private trans_speedValue As Integer
    Private dataBlockValue As UInt16
    Private sample_bitsValue As UInt16
    Private dataFlagValue As Byte()
    Private wav_lenValue As UInt32

    Public Property riff() As Byte()
        Get
            Return riffValue
        End Get
        Set(ByVal value As Byte())
            riffValue = value
        End Set
    End Property

    Public Property file_len() As UInt32
        Get
            Return file_lenValue
        End Get
        Set(ByVal value As UInt32)
            file_lenValue = value
        End Set
    End Property

    Public Property wave() As Byte()
        Get
            Return waveValue
        End Get
        Set(ByVal value As Byte())
            waveValue = value
        End Set
    End Property

    ' /FMT Chunk
    ' #   Format Chunk
    ' The FORMAT sub-chunk sets forth the parameters of the audio (sampling rate, compression, etc).
    '   Offset    Size    Name             Description
    '  12         4     Subchunk1ID      Contains the letters "fmt "
    '                                (0x666d7420 big-endian form).
    '  16         4     Subchunk1Size    16 for PCM.  This is the size of the
    '                                rest of the Subchunk which follows this number.
    '  20         2     AudioFormat      PCM = 1
    '  22         2     NumChannels      Mono = 1, Stereo = 2, etc.
    '  24         4     SampleRate       8000, 44100, etc.
    '  28         4     ByteRate         == SampleRate * NumChannels * BitsPerSample/8 
    '  32         2     BlockAlign       == NumChannels * BitsPerSample/8.  This is the
    '                                number of bytes per sample including all channels.
    '  34         2     BitsPerSample    8 bits = 8, 16 bits = 16, etc.
    '           2     ExtraParamSize   if PCM, then doesn't exist.
    '           X     ExtraParams      Space for extra parameters.
    '/FMT Chunk
    Public Property fmt() As Byte()
        Get
            Return fmtValue
        End Get
        Set(ByVal value As Byte())
            fmtValue = value
        End Set
    End Property

    Public Property NI1() As UInt32
        Get
            Return NI1Value
        End Get
        Set(ByVal value As UInt32)
            NI1Value = value
        End Set
    End Property

    Public Property format_type() As UInt16
        Get
            Return format_typeValue
        End Get
        Set(ByVal value As UInt16)
            format_typeValue = value
        End Set
    End Property

    Public Property channels() As UInt16
        Get
            Return channelsValue
        End Get
        Set(ByVal value As UInt16)
            channelsValue = value
        End Set
    End Property

    Public Property frequency() As UInt32
        Get
            Return frequencyValue
        End Get
        Set(ByVal value As UInt32)
            frequencyValue = value
        End Set
    End Property

    Public Property trans_speed() As Integer
        Get
            Return trans_speedValue
        End Get
        Set(ByVal value As Integer)
            trans_speedValue = value
        End Set
    End Property

    Public Property dataBlock() As UInt16
        Get
            Return dataBlockValue
        End Get
        Set(ByVal value As UInt16)
            dataBlockValue = value
        End Set
    End Property

    Public Property sample_bits() As UInt16
        Get
            Return sample_bitsValue
        End Get
        Set(ByVal value As UInt16)
            sample_bitsValue = value
        End Set
    End Property

    ' /Data Chunk
    ' #   Data Chunk
    ' The DATABLOCK sub-chunk contains the size of the data and the actual sound:
    '   Offset    Size    Name             Description
    '  36         4     Subchunk2ID      Contains the letters "data"
    '                                (0x64617461 big-endian form).
    '  40         4     Subchunk2Size    == NumSamples * NumChannels * BitsPerSample/8
    '                                This is the number of bytes in the data.
    '  44         *     Data             The actual sound data.
    Public Property dataFlag() As Byte()
        Get
            Return dataFlagValue
        End Get
        Set(ByVal value As Byte())
            dataFlagValue = value
        End Set
    End Property

    Public Property wav_len() As UInt32
        Get
            Return wav_lenValue
        End Get
        Set(ByVal value As UInt32)
            wav_lenValue = value
        End Set
    End Property

    ''' <summary>
    ''' The four tag arrays are sized to 4 bytes so Unescape can Array.Copy straight into them.
    ''' Escape replaces them with new ASCII arrays, which are also 4 bytes long.
    ''' </summary>
    Public Sub New()
        '#   Next   four   bytes  'RIFF'
        Array.Resize(riff, 4)

        '#   next   four   bytes  'WAVE'
        Array.Resize(wave, 4)

        '#   next   four   bytes   'fmt '
        Array.Resize(fmt, 4)

        '#   next   four   bytes  'data'
        Array.Resize(dataFlag, 4)
    End Sub

    ''' <summary>
    ''' Returns Nothing if the file does not exist. It also returns Nothing if Unescape fails, so
    ''' callers cannot tell the two cases apart.
    ''' </summary>
    Public Function ConvertWav2Pcm(ByVal fp As String) As Byte()
        If Microsoft.VisualBasic.FileIO.FileSystem.FileExists(fp) = False Then
            Return Nothing
        End If
        Dim bytes() As Byte = FileIO.FileSystem.ReadAllBytes(fp)


        Return Unescape(bytes)

    End Function

    ''' <summary>
    ''' Returns Nothing if the file does not exist, or if Escape fails.
    ''' </summary>
    Public Function ConvertPcmFile2Wav(ByVal fp As String) As Byte()
        If Microsoft.VisualBasic.FileIO.FileSystem.FileExists(fp) = False Then
            Return Nothing
        End If
        Dim bytes() As Byte = FileIO.FileSystem.ReadAllBytes(fp)


        Return Escape(bytes)

    End Function

    ''' <summary>
    ''' Expects the header at the fixed 44-byte layout: it reads 12 + 24 + 8 bytes, then the audio.
    ''' The tag and format fields are stored as read and are not compared with expected values.
    ''' </summary>
    Public Function Unescape(ByVal dataBuff() As Byte) As Byte()
        Try
            Dim offset As Integer = 0

            Array.Copy(dataBuff, offset, riff, 0, 4)
            offset += 4

            file_len = ModulePublic.GetInt32FromByteArray(dataBuff, offset)
            offset += 4

            Array.Copy(dataBuff, offset, wave, 0, 4)
            offset += 4

            Array.Copy(dataBuff, offset, fmt, 0, 4)
            offset += 4

            NI1 = ModulePublic.GetInt32FromByteArray(dataBuff, offset)
            offset += 4

            format_type = ModulePacket.GetShortFromByteArray(dataBuff, offset)
            offset += 2

            channels = ModulePacket.GetShortFromByteArray(dataBuff, offset)
            offset += 2

            frequency = ModulePublic.GetInt32FromByteArray(dataBuff, offset)
            offset += 4

            trans_speed = ModulePublic.GetInt32FromByteArray(dataBuff, offset)
            offset += 4

            dataBlock = ModulePacket.GetShortFromByteArray(dataBuff, offset)
            offset += 2

            sample_bits = ModulePacket.GetShortFromByteArray(dataBuff, offset)
            offset += 2

            Array.Copy(dataBuff, offset, dataFlag, 0, 4)
            offset += 4

            wav_len = ModulePublic.GetInt32FromByteArray(dataBuff, offset)
            offset += 4

            ' The array length is the data-chunk size from offset 40. For example, wav_len 1000
            ' gives wavData(999), which is 1000 bytes.
            Dim wavData(wav_len - 1) As Byte

            ' Throws if fewer than wav_len bytes follow the header. The Catch then logs the error
            ' and the method returns Nothing.
            Array.Copy(dataBuff, offset, wavData, 0, wavData.Length)
            Return wavData
        Catch ex As Exception
            ' Every failure ends here. This includes a Nothing buffer or one shorter than 44
            ' bytes, and the caller only sees Nothing.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPCMWavConverter_Unescape")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps raw samples as 8000 Hz, mono, 16-bit PCM, whatever they actually are. An empty input
    ''' gives a 44-byte header with a data size of 0.
    ''' </summary>
    Public Function Escape(ByVal pcmData() As Byte) As Byte()
        Try
            ' After the resize, the array is pcmData.Length + 44 zero bytes. The samples go in at
            ' offset 44, and the header then fills bytes 0-43.
            Dim retByte(0) As Byte
            Array.Resize(retByte, pcmData.Length + 44)
            System.Array.Copy(pcmData, 0, retByte, 44, pcmData.Length)

            '创建wav文件
            riff = System.Text.Encoding.ASCII.GetBytes("RIFF")
            ' This is the size of everything after the first 8 bytes. For example, 1000 samples
            ' bytes give 1044 total, so 1036.
            file_len = retByte.Length - 8
            wave = System.Text.Encoding.ASCII.GetBytes("WAVE")
            fmt = System.Text.Encoding.ASCII.GetBytes("fmt ")
            NI1 = 16
            format_type = 1
            channels = 1
            frequency = 8000
            ' Byte rate = 8000 Hz * 1 channel * 16 bits / 8 = 16000. This must change if
            ' frequency, channels or sample_bits change.
            trans_speed = 16000
            ' Block align = 1 channel * 16 bits / 8 = 2 bytes per sample frame.
            dataBlock = 2
            sample_bits = 16
            dataFlag = System.Text.Encoding.ASCII.GetBytes("data")
            ' The data-chunk size excludes the 44-byte header. For example, 1044 - 44 = 1000.
            wav_len = retByte.Length - 44

            Dim offset As Integer = 0

            ' The writes run in ascending order, so offset reaches 44 exactly after wav_len. That
            ' is where the PCM copy already begins.
            Array.Copy(riff, 0, retByte, offset, riff.Length)
            offset += riff.Length

            Dim fieldByte() As Byte = ModulePublic.ConvertInt32ToArray(file_len)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length



            Array.Copy(wave, 0, retByte, offset, wave.Length)
            offset += wave.Length


            Array.Copy(fmt, 0, retByte, offset, fmt.Length)
            offset += fmt.Length


            fieldByte = ModulePublic.ConvertInt32ToArray(NI1)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length

            fieldByte = ModulePacket.ConvertShortToArray(format_type)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length

            fieldByte = ModulePacket.ConvertShortToArray(channels)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length


            fieldByte = ModulePublic.ConvertInt32ToArray(frequency)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length


            fieldByte = ModulePublic.ConvertInt32ToArray(trans_speed)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length


            fieldByte = ModulePacket.ConvertShortToArray(dataBlock)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length

            fieldByte = ModulePacket.ConvertShortToArray(sample_bits)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length


            Array.Copy(dataFlag, 0, retByte, offset, dataFlag.Length)
            offset += dataFlag.Length


            fieldByte = ModulePublic.ConvertInt32ToArray(wav_len)
            Array.Copy(fieldByte, 0, retByte, offset, fieldByte.Length)
            offset += fieldByte.Length

            Return retByte
        Catch ex As Exception
            ' A Nothing pcmData fails on .Length before anything is written. It is logged here and
            ' the method returns Nothing.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPCMWavConverter_Escape")
        End Try
        Return Nothing
    End Function

End Class
