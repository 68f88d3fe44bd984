' Wraps one GPX 1.1 track-segment XElement and derives per-step figures from its track points.
' Waypoints builds a fresh read-only list of GpxWaypoint wrappers on each read. Distances,
' TimeSpans and BoundingBox each take that list once and walk it. Nothing is cached, so edits to
' the XML show up on the next read.
Imports System.Xml.Linq

Namespace Gpx
    Public Class GpxTrackSegment
        Protected node As XElement

        Public Sub New(ByVal node As XElement)
            Me.node = node
        End Sub

        Public ReadOnly Property Waypoints() As IList(Of GpxWaypoint)
            Get
                ' Only direct trkpt children in the GPX 1.1 namespace count. Elements in any other
                ' namespace, or nested deeper, are ignored.
                Return (From x In node.Elements("{http://www.topografix.com/GPX/1/1}trkpt") Select New GpxWaypoint(x)).ToList.AsReadOnly
            End Get
        End Property

        Public ReadOnly Property Distances() As List(Of Double)
            Get
                Dim retV As New List(Of Double)
                Dim watpoints As IList(Of GpxWaypoint)
                watpoints = Me.Waypoints
                ' n points give n-1 steps, e.g. 3 points give 2 distances. With 0 or 1 point the
                ' loop bound falls below 0 and the list stays empty.
                For i As Integer = 0 To watpoints.Count - 2
                    retV.Add(GpxPoint.GetDistance(watpoints(i), watpoints(i + 1)))
                Next
                Return retV
            End Get
        End Property

        Public ReadOnly Property TimeSpans() As List(Of TimeSpan)
            Get
                Dim retV As New List(Of TimeSpan)
                Dim watpoints As IList(Of GpxWaypoint)
                watpoints = Me.Waypoints
                For i As Integer = 0 To watpoints.Count - 2
                    ' Entry i is point i+1's Time minus point i's Time, so points stored out of
                    ' time order produce negative spans.
                    retV.Add(watpoints(i + 1).Time - watpoints(i).Time)
                Next
                Return retV
            End Get
        End Property


        Public ReadOnly Property BoundingBox() As BoundingBox
            Get
                Dim watpoints As IList(Of GpxWaypoint)
                watpoints = Me.Waypoints
                ' A segment with no points has no box and returns Nothing.
                If Waypoints.Count = 0 Then
                    Return Nothing
                Else
                    Dim bbox As New BoundingBox
                    With bbox
                        ' Seeds the box at the first point, with Left and Right at its longitude
                        ' and Top and Bottom at its latitude. The remaining points are then passed
                        ' to Add.
                        .Right = InlineAssignHelper(.Left, watpoints(0).Longitude)
                        .Bottom = InlineAssignHelper(.Top, watpoints(0).Latitude)
                    End With
                    For i As Integer = 1 To watpoints.Count - 1
                        bbox.Add(watpoints(i).Longitude, watpoints(i).Latitude)
                    Next
                    Return bbox
                End If
            End Get
        End Property

        ''' <summary>
        ''' Sets target through ByRef and returns the same value, so one statement fills two
        ''' members.
        ''' </summary>
        Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
            target = value
            Return value
        End Function

    End Class
End Namespace
