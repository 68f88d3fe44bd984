' Adds the GPX waypoint text fields name, cmt, desc and src on top of GpxPoint's element wrapper.
' Each property reads or writes the child element of the same name on the wrapped node through the
' publicModule helpers, and the class holds no fields of its own.
Imports System.Xml.Linq

Namespace Gpx
    Public Class GpxWaypoint
        Inherits GpxPoint

        Public Sub New(ByVal node As XElement)
            MyBase.New(node)
        End Sub

        Public Property Name() As String
            Get
                Return publicModule.GetElementContent(node, "name", String.Empty)
            End Get
            Set(ByVal value As String)
                ' The value goes straight into the XML node and is not kept in this class, so a
                ' later Name read reflects the element's current content.
                publicModule.SetElementContent(node, "name", value)
            End Set
        End Property


        Public Property Comment() As String
            Get
                Return publicModule.GetElementContent(node, "cmt", String.Empty)
            End Get
            Set(ByVal value As String)
                publicModule.SetElementContent(node, "cmt", value)
            End Set
        End Property

        Public Property Description() As String
            Get
                Return publicModule.GetElementContent(node, "desc", String.Empty)
            End Get
            Set(ByVal value As String)
                publicModule.SetElementContent(node, "desc", value)
            End Set
        End Property

        ''' <summary>
        ''' Maps to the GPX src element. Like the other three properties, it reads with String.Empty
        ''' as the fallback argument.
        ''' </summary>
        Public Property Source() As String
            Get
                Return publicModule.GetElementContent(node, "src", String.Empty)
            End Get
            Set(ByVal value As String)
                publicModule.SetElementContent(node, "src", value)
            End Set
        End Property

    End Class
End Namespace
