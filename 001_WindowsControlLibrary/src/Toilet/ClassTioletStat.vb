' Holds the stay, out and in counts for one toilet area plus an extension value sent with them.
' Callers add key-value pairs through the AddExtension methods, then InitExtension turns the list
' into JSON-like text stored in extension. kvList has no DataMember and is excluded from XML and
' script serialization, so only extension carries the pairs out.
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization


Namespace Toilet
    <Serializable()> <DataContract()> Public Class ClassTioletStat


        <DataMember(Name:="stay")>
        Public Property iStay As Integer

        <DataMember(Name:="out")>
        Public Property iOut As Integer

        <DataMember(Name:="in")>
        Public Property iIn As Integer


        <DataMember(Name:="extension")>
        Public Property extension As Object = New Object


        <XmlIgnore>
        <ScriptIgnore>
        Public Property kvList As List(Of KeyValuePair(Of String, Integer)) = New List(Of KeyValuePair(Of String, Integer))

        ''' <summary>
        ''' Must run after the Add calls for extension to reflect them, and it never clears kvList.
        ''' Each value is written quoted, so the pair pit_1 and 2 gives {"pit_1":"2"}, and an empty
        ''' list gives {}.
        ''' </summary>
        Public Sub InitExtension()
            If kvList.Count = 0 Then
                Dim emptySb As New StringBuilder
                emptySb.Append("{")
                emptySb.Append("}")

                extension = emptySb.ToString()
                Exit Sub
            End If

            Dim kvStrList As New List(Of String)
            For Each kv In kvList
                Dim kvVal = kv.Value

                kvStrList.Add(String.Format("""{0}"":""{1}""", kv.Key, kvVal))

            Next

            Dim SB As New StringBuilder
            SB.Append("{")
            SB.Append(String.Join(",", kvStrList))
            SB.Append("}")

            extension = SB.ToString()

        End Sub

        ''' <summary>
        ''' Stores the enum's numeric value under pit_ plus the number, so sn 3 gives pit_3; a
        ''' repeated sn adds a second pair instead of replacing the first.
        ''' </summary>
        Public Sub AddExtensionKw(sn As Integer, kw As EnumKWState)
            Dim kwValue As Integer = kw
            Dim kv As New KeyValuePair(Of String, Integer)("pit_" & sn, kwValue)
            kvList.Add(kv)
        End Sub

        ''' <summary>
        ''' Same as AddExtensionKw but under the urinal_ prefix.
        ''' </summary>
        Public Sub AddExtensionNDW(sn As Integer, kw As EnumKWState)
            Dim kwValue As Integer = kw

            Dim kv As New KeyValuePair(Of String, Integer)("urinal_" & sn, kwValue)
            kvList.Add(kv)
        End Sub

        Public Sub AddExtensionTemp(temp As Integer)
            Dim kv As New KeyValuePair(Of String, Integer)("temperature", temp)
            kvList.Add(kv)
        End Sub

        Public Sub AddExtensionHumidity(temp As Integer)
            Dim kv As New KeyValuePair(Of String, Integer)("humidity", temp)
            kvList.Add(kv)
        End Sub
        Public Sub AddExtensionNH3(temp As Integer)
            Dim kv As New KeyValuePair(Of String, Integer)("NH3", temp)
            kvList.Add(kv)
        End Sub
        Public Sub AddExtensionHs(temp As Integer)
            Dim kv As New KeyValuePair(Of String, Integer)("hs", temp)
            kvList.Add(kv)
        End Sub

        Public Sub AddExtensionFrog(temp As Integer)
            Dim kv As New KeyValuePair(Of String, Integer)("frog", temp)
            kvList.Add(kv)
        End Sub
    End Class
End Namespace
