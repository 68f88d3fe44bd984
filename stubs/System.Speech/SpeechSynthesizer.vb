' Stand-in for System.Speech.Synthesis (the Windows speech engine, not in Mono). Only what
' NetLibrary.ModuleFuctions.GenTTSWav calls. There is no voice: Speak writes a valid PCM wave
' file of silence, 100 ms per character of the prompt, to the file set by SetOutputToWaveFile.
Namespace System.Speech.Synthesis

    Public Enum SynthesisTextFormat
        Text = 0
        Ssml = 1
    End Enum

    Public Class Prompt
        Public ReadOnly Property Text As String
        Public ReadOnly Property Format As SynthesisTextFormat

        Public Sub New(textToSpeak As String, media As SynthesisTextFormat)
            Text = If(textToSpeak, "")
            Format = media
        End Sub
    End Class

    Public NotInheritable Class SpeechSynthesizer
        Implements IDisposable

        Private Const SampleRate As Integer = 16000
        Private outputFile As String

        Public Sub SetOutputToWaveFile(path As String)
            outputFile = path
        End Sub

        Public Sub SetOutputToNull()
            outputFile = Nothing
        End Sub

        Public Sub Speak(prompt As Prompt)
            If outputFile Is Nothing Then Return
            Dim dataLength As Integer = prompt.Text.Length * SampleRate \ 10 * 2
            Using w As New BinaryWriter(File.Create(outputFile))
                w.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
                w.Write(36 + dataLength)
                w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
                w.Write(16)
                w.Write(CShort(1))
                w.Write(CShort(1))
                w.Write(SampleRate)
                w.Write(SampleRate * 2)
                w.Write(CShort(2))
                w.Write(CShort(16))
                w.Write(Text.Encoding.ASCII.GetBytes("data"))
                w.Write(dataLength)
                w.Write(New Byte(dataLength - 1) {})
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            outputFile = Nothing
        End Sub
    End Class

End Namespace
