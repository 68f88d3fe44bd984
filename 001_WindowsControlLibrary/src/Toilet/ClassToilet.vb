' Report body holding a time value and four ClassTioletStat groups, each serialized under its
' DataMember name.
Imports System.Runtime.Serialization

Namespace Toilet
    <Serializable()> <DataContract()> Public Class ClassToilet

        <DataMember(Name:="unisex")>
        Public Property unisex As ClassTioletStat = New ClassTioletStat

        <DataMember(Name:="time")>
        Public Property time As Integer

        <DataMember(Name:="male")>
        Public Property male As ClassTioletStat = New ClassTioletStat

        <DataMember(Name:="female")>
        Public Property female As ClassTioletStat = New ClassTioletStat

        <DataMember(Name:="third")>
        Public Property third As ClassTioletStat = New ClassTioletStat

        ''' <summary>
        ''' Shallow copy: the clone shares the four stat objects with the original, so adding
        ''' entries to one's male.kvList shows in the other.
        ''' </summary>
        Public Function Clone() As ClassToilet
            Dim rtnToilet As New ClassToilet With {
                .female = Me.female,
                .male = Me.male,
                .third = Me.third,
                .time = Me.time,
                .unisex = Me.unisex
            }

            Return rtnToilet
        End Function

    End Class
End Namespace
