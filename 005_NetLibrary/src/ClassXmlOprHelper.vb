' Builds XML documents with System.Xml and writes them to disk. OutPutFileForTalvaLio calls the
' other members in order: CreateXmlDoc adds the declaration, CreateRoot adds the root,
' CreateSubNode and AppendElement add rows and cells, and SaveXml writes the file. Each builder
' catches its own exceptions and logs them through ClassMyLog. It then returns Nothing or skips
' its step, so a failure lets later calls receive Nothing, fail and log in turn, and nothing is
' thrown to the caller.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports CommonDll

Public Class ClassXmlOprHelper
    Public Const version As String = "1.0"
    Public Const encodings As String = "UTF-8"
    Public Const standAlone As String = ""
    Private Function Equal(a As String, b As String) As String
        Return a.ToLower.CompareTo(b.ToLower)
    End Function
    ''' <summary>
    ''' Writes one Row per list item under a Rows root. Each name in outPutCols is both the element
    ''' name and the property read, except that "id" in any case reads "guid" while the element
    ''' keeps the given name, so "ID" yields an ID element holding the guid value.
    ''' </summary>
    Public Sub OutPutFileForTalvaLio(Of T)(personList As List(Of T), path As String, fileName As String, outPutCols As String())
        Dim doc As XmlDocument = CreateXmlDoc()
        Dim rootNode = CreateRoot(doc, "Rows")
        For Each itm In personList
            Dim node2 = CreateSubNode(doc, rootNode, "Row")
            For Each col In outPutCols
                Dim propertyName = col
                If col.ToLower = "id" Then propertyName = "guid"
                Dim obj = GetDataByPropertyByName(propertyName, itm)
                If TypeOf (obj) Is DateTime Then
                    Dim dt As DateTime = obj
                    ' Dates on the first day of 1970, at any time of day, become an empty element.
                    ' Other dates use a culture-independent pattern with a 24-hour HH.
                    If dt.Year = 1970 AndAlso
                        dt.Month = 1 AndAlso
                        dt.Day = 1 Then
                        obj = ""
                    Else
                        obj = dt.ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
                    End If

                End If
                ' A Nothing obj reaches the Length check in AppendElement, which throws and is
                ' logged, so that column is left out of its row.
                Me.AppendElement(doc, node2, col, obj)
            Next
        Next

        SaveXml(fileName, path, doc)
    End Sub
    Public Sub SaveXml(fileName As String, path As String, xml As XmlDocument)

        If Not Directory.Exists(path) Then
            Directory.CreateDirectory(path)
        End If
        ' The folder and file name are joined with "/". The file is overwritten and encoded as
        ' UTF-8 without a byte order mark, matching the declared encoding.
        Using sw = New StreamWriter(String.Format("{0}/{1}", path, fileName), False, New UTF8Encoding(False))
            xml.Save(sw)
        End Using
    End Sub

    Public Function CreateXmlDoc() As XmlDocument
        Dim XmlDoc As XmlDocument = New XmlDocument()
        Dim dec = XmlDoc.CreateXmlDeclaration(version, encodings, standAlone)
        dec.Encoding = encodings
        XmlDoc.AppendChild(dec)
        Return XmlDoc
    End Function

    Public Function CreateRoot(doc As XmlDocument, rootName As String) As XmlNode

        Try
            Dim root As XmlNode = doc.CreateNode(XmlNodeType.Element, rootName, "")
            ' A document holds only one root element, so a second call on the same document makes
            ' AppendChild throw, and the method returns Nothing.
            Return doc.AppendChild(root)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CreateRoot")
        End Try
        Return Nothing
    End Function

    Public Function CreateSubNode(doc As XmlDocument, parentNode As XmlNode, rootName As String) As XmlNode
        Try
            Dim newNode As XmlNode = doc.CreateNode(XmlNodeType.Element, rootName, "")
            Return parentNode.AppendChild(newNode)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CreateSubNode")
        End Try
        Return Nothing
    End Function

    Public Sub AppendElement(doc As XmlDocument, node As XmlNode, elementName As String, elementText As String)
        Try
            Dim newNode As XmlNode = doc.CreateNode(XmlNodeType.Element, elementName, "")
            ' Empty text leaves the element with no children, so it is saved as a self-closing
            ' tag.
            If elementText.Length > 0 Then
                newNode.InnerText = elementText
            End If
            node.AppendChild(newNode)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "AppendElement")
        End Try
    End Sub

    Public Sub AppendAttr(doc As XmlDocument, node As XmlNode, attrName As String, attrValue As String)
        Try
            Dim newAttr As XmlAttribute = doc.CreateAttribute(attrName)
            newAttr.Value = attrValue
            node.Attributes.Append(newAttr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "AppendAttr")
        End Try
    End Sub
End Class
