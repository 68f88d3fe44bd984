Option Compare Text

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Web
Imports Newtonsoft.Json
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Collections.Concurrent

Public Module ModuleMem

    Public Function ReadMemFile2T(Of T)(memFile As String) As T
        Try
            If FileIO.FileSystem.FileExists(memFile) Then
                ' Nothing comes back both when the file is missing and when reading fails, and a
                ' failure is logged first. For a structure type T, Nothing is the type's default
                ' value. The stream opens with the default sharing mode, so a writer holding the
                ' same file open makes the open fail into that logged path.
                Using fs As New FileStream(memFile, FileMode.Open)
                    Dim obj As New BinaryFormatter()
                    ' The whole file is read as one serialized object graph, and the object is
                    ' converted to T on return. A file written by several appending saves yields
                    ' only the first object.
                    Return obj.Deserialize(fs)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2Hashtable:" & memFile)
        End Try

        Return Nothing
    End Function
    Public Function ReadMemFile2Hashtable(Of T)(memFile As String) As T
        Try
            If FileIO.FileSystem.FileExists(memFile) Then
                ' Same read as ReadMemFile2T: one object is deserialized from the start of the
                ' file and converted to T. A missing file or any failure yields Nothing.
                Using fs As New FileStream(memFile, FileMode.Open)
                    Dim obj As New BinaryFormatter()
                    Return obj.Deserialize(fs)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2Hashtable:" & memFile)
        End Try

        Return Nothing
    End Function

    Public Function ReadMemFile2CoT(Of T)(memFile As String) As ConcurrentDictionary(Of String, T)
        Try
            If FileIO.FileSystem.FileExists(memFile) Then
                ' A missing file or a failed read returns Nothing rather than an empty dictionary,
                ' so callers must check for Nothing before use.
                Using fs As New FileStream(memFile, FileMode.Open)
                    Dim obj As New BinaryFormatter()
                    Return obj.Deserialize(fs)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2Hashtable:" & memFile)
        End Try

        Return Nothing
    End Function
    Public Function ReadMemFile2Queue(memFile As String) As Queue
        Try
            If FileIO.FileSystem.FileExists(memFile) Then
                ' A missing file or an outer failure returns Nothing. An existing file, even an
                ' empty one, returns a queue.
                Using fs As New FileStream(memFile, FileMode.Open)
                    Dim qq As New Queue
                    fs.Seek(0, SeekOrigin.Begin)
                    ' The file may hold several serialized queues one after another, as left by
                    ' SaveMemFileFromQueue with FileMode.Append. Each pass reads one and drains it
                    ' into qq in order. Example: segments [a,b] then [c] give a,b,c.
                    Do Until fs.Position = fs.Length
                        Try
                            Dim obj As New BinaryFormatter()
                            Dim cache As Queue = obj.Deserialize(fs)
                            If cache IsNot Nothing Then
                                Do While cache.Count > 0
                                    qq.Enqueue(cache.Dequeue)
                                Loop
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2Queue111:" & memFile)
                            ' A damaged or incomplete segment ends the read. The items merged so
                            ' far are still returned, and the rest of the file is ignored.
                            Exit Do
                        End Try
                    Loop
                    Return qq
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2Queue:" & memFile)
        End Try

        Return Nothing
    End Function

    Public Function ReadMemFile2QueueKeyValueByte(memFile As String) As Queue(Of KeyValuePair(Of String, Byte()))
        Try
            If FileIO.FileSystem.FileExists(memFile) Then
                Using fs As New FileStream(memFile, FileMode.Open)
                    Dim qq As New Queue(Of KeyValuePair(Of String, Byte()))
                    fs.Seek(0, SeekOrigin.Begin)
                    ' Same segment-by-segment merge as ReadMemFile2Queue, but for key/byte-array
                    ' pairs. A bad segment stops the loop and keeps the pairs read before it.
                    Do Until fs.Position = fs.Length
                        Try
                            Dim obj As New BinaryFormatter()
                            Dim cache As Queue(Of KeyValuePair(Of String, Byte())) = obj.Deserialize(fs)
                            If cache IsNot Nothing Then
                                Do While cache.Count > 0
                                    qq.Enqueue(cache.Dequeue)
                                Loop
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2QueueKeyValueString:" & memFile)
                            Exit Do
                        End Try
                    Loop
                    Return qq
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2QueueKeyValueString1:" & memFile)
        End Try

        Return Nothing
    End Function
    Public Function ReadMemFile2QueueKeyValueString(memFile As String) As Queue(Of KeyValuePair(Of String, String))
        Try
            If FileIO.FileSystem.FileExists(memFile) Then
                Using fs As New FileStream(memFile, FileMode.Open)
                    Dim qq As New Queue(Of KeyValuePair(Of String, String))
                    fs.Seek(0, SeekOrigin.Begin)
                    ' Same segment-by-segment merge for key/string pairs. An empty file skips the
                    ' loop and returns an empty queue, not Nothing.
                    Do Until fs.Position = fs.Length
                        Try
                            Dim obj As New BinaryFormatter()
                            Dim cache As Queue(Of KeyValuePair(Of String, String)) = obj.Deserialize(fs)
                            If cache IsNot Nothing Then
                                Do While cache.Count > 0
                                    qq.Enqueue(cache.Dequeue)
                                Loop
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2QueueKeyValueString:" & memFile)
                            Exit Do
                        End Try
                    Loop
                    Return qq
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile2QueueKeyValueString1:" & memFile)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The default FileMode.Create replaces the file. Any other mode the caller passes is handed
    ''' straight to FileStream. Returns False after logging when opening or serializing fails, so a
    ''' partly written file can remain.
    ''' </summary>
    Public Function SaveMemFileFromT(Of T)(memFile As String, saveSrc As T, src As String, Optional ByVal fileMode As FileMode = FileMode.Create) As Boolean
        Try
            Using fs As New FileStream(memFile, fileMode)
                Dim obj As New BinaryFormatter()
                obj.Serialize(fs, saveSrc)
            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveMemFileFromT--" & src & ex.StackTrace)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Identical to SaveMemFileFromT: it serializes any value of type t, not only hashtables. The
    ''' src text is only used to label the log entry.
    ''' </summary>
    Public Function SaveMemFileFromHashtable(Of t)(memFile As String, hs As t, src As String, Optional ByVal fileMode As FileMode = FileMode.Create) As Boolean
        Try
            Using fs As New FileStream(memFile, fileMode)
                Dim obj As New BinaryFormatter()
                obj.Serialize(fs, hs)
            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveMemFileFromHashtable--" & src & ex.StackTrace)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Passing FileMode.Append adds one more serialized queue after the existing ones.
    ''' ReadMemFile2Queue later merges all of them into a single queue.
    ''' </summary>
    Public Function SaveMemFileFromQueue(memFile As String, hs As Queue, src As String, Optional ByVal fileMode As FileMode = FileMode.Create) As Boolean
        Try
            Using fs As New FileStream(memFile, fileMode)
                Dim obj As New BinaryFormatter()
                obj.Serialize(fs, hs)
            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveMemFileFromQueue--" & src)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' The key/string overload pairs with ReadMemFile2QueueKeyValueString. Appending writes one
    ''' segment per call.
    ''' </summary>
    Public Function SaveMemFileFromQueue(memFile As String, hs As Queue(Of KeyValuePair(Of String, String)), src As String, Optional ByVal fileMode As FileMode = FileMode.Create) As Boolean
        Try
            Using fs As New FileStream(memFile, fileMode)
                Dim obj As New BinaryFormatter()
                obj.Serialize(fs, hs)
            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveMemFileFromQueue--" & src)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The key/byte-array overload pairs with ReadMemFile2QueueKeyValueByte. The file is opened
    ''' with the given mode and closed before returning True.
    ''' </summary>
    Public Function SaveMemFileFromQueue(memFile As String, hs As Queue(Of KeyValuePair(Of String, Byte())), src As String, Optional ByVal fileMode As FileMode = FileMode.Create) As Boolean
        Try
            Using fs As New FileStream(memFile, fileMode)
                Dim obj As New BinaryFormatter()
                obj.Serialize(fs, hs)
            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveMemFileFromQueue--" & src)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The clone is made by writing source to memory with a DataContractSerializer for the declared
    ''' type T and reading it back. Serialization errors are not caught and reach the caller.
    ''' </summary>
    Public Function DeepCloneDc(Of T)(ByVal source As T) As T
        Dim serializer As DataContractSerializer =
        New DataContractSerializer(GetType(T))
        Using stream = New MemoryStream()
            serializer.WriteObject(stream, source)
            ' The stream must be rewound after writing, or ReadObject would start at the end and
            ' find nothing to read.
            stream.Seek(0, SeekOrigin.Begin)
            Return DirectCast(serializer.ReadObject(stream), T)
        End Using
    End Function
    Public Function DeepCloneMustSerial(Of T)(ByVal source As T) As T
        ' 不考虑泛型类的子类 
        If Not GetType(T).IsSerializable Then
            Throw New ArgumentException("The type must be serializable.", "source")
        End If

        ' 处理 null 源 
        If Object.ReferenceEquals(source, Nothing) Then
            Return Nothing
        End If

        Dim formatter As IFormatter = New BinaryFormatter()
        Dim stream As Stream = New MemoryStream()
        Using stream
            formatter.Serialize(stream, source)
            stream.Seek(0, SeekOrigin.Begin)
            Return CType(formatter.Deserialize(stream), T)
        End Using
    End Function
    ''' <summary>
    ''' Round-trips through a Json.NET string, so only what Json.NET serializes by default is
    ''' carried over. A Nothing source returns Nothing without serializing.
    ''' </summary>
    Public Function CloneJson(Of T)(source As T) As T
        If (Object.ReferenceEquals(source, Nothing)) Then
            Return Nothing
        End If

        ' this is quite an expensive hack to clone objects but creating proper Clone methods will take a long time.
        Dim jsonSerializerSettings = New JsonSerializerSettings() With {.ObjectCreationHandling = ObjectCreationHandling.Replace}

        ' Replace makes Json.NET create new objects and collections instead of filling ones the
        ' constructor already made. Without it, a list initialized in the constructor would end up
        ' holding its defaults plus the copied items.
        Return JsonConvert.DeserializeObject(Of T)(JsonConvert.SerializeObject(source), jsonSerializerSettings)
    End Function

    ''' <summary>
    ''' Properties are read from a fresh instance of T, so T needs a public parameterless
    ''' constructor. Only properties carrying DescAttribute are added. Their names are lower-cased,
    ''' with desc and memo copied from the first attribute found.
    ''' </summary>
    Public Function GetDescPropertyList(Of T)(p As T) As List(Of DescAttribute)
        Dim rst As New List(Of DescAttribute)
        Dim target = Activator.CreateInstance(Of T)()
        Dim pis As PropertyInfo() = target.GetType.GetProperties
        For Each pi As PropertyInfo In pis
            Dim item As New DescAttribute
            item.proName = pi.Name.ToLower
            Dim attributes() As Object = pi.GetCustomAttributes(GetType(DescAttribute), True)
            If attributes Is Nothing OrElse attributes.Count = 0 Then
                item.desc = ""
                item.memo = ""
            Else
                Dim dp As DescAttribute = attributes(0)
                item.desc = dp.desc
                item.memo = dp.memo
                rst.Add(item)
            End If
        Next
        Return rst
    End Function

    ''' <summary>
    ''' Returns Nothing when no property matches colName. A matching property without DescAttribute
    ''' still returns an item, with empty desc and memo, so callers can tell the two cases apart.
    ''' </summary>
    Public Function GetDescProperty(Of T)(p As T, colName As String) As DescAttribute
        Dim target = Activator.CreateInstance(Of T)()
        Dim pis As PropertyInfo() = target.GetType.GetProperties
        For Each pi As PropertyInfo In pis
            ' Under Option Compare Text the = comparison is already case-insensitive, and the
            ' ToLower calls make the same match.
            If pi.Name.ToLower = colName.ToLower Then
                Dim item As New DescAttribute
                item.proName = pi.Name.ToLower
                Dim attributes() As Object = pi.GetCustomAttributes(GetType(DescAttribute), True)
                If attributes Is Nothing OrElse attributes.Count = 0 Then
                    item.desc = ""
                    item.memo = ""
                    Return item
                Else
                    Dim dp As DescAttribute = attributes(0)
                    item.desc = dp.desc
                    item.memo = dp.memo
                    Return item
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the lower-cased names of T's public properties, taken from a new T. For a class with
    ''' Id and Name it gives {"id","name"}.
    ''' </summary>
    Public Function PropertyList(Of T)(p As T) As String()
        Dim rst As New List(Of String)
        Dim target = Activator.CreateInstance(Of T)()
        Dim pis As PropertyInfo() = target.GetType.GetProperties
        For Each pi As PropertyInfo In pis
            rst.Add(pi.Name.ToLower)
        Next
        Return rst.ToArray()
    End Function
    ''' <summary>
    ''' Builds a quoted, comma-separated header. For properties Id and Name it yields "id","name".
    ''' The final comma is trimmed after the loop.
    ''' </summary>
    Public Function PropertyString(Of T)(p As T) As String
        Dim sb As New StringBuilder
        Dim target = Activator.CreateInstance(Of T)()
        Dim pis As PropertyInfo() = target.GetType.GetProperties
        For Each pi As PropertyInfo In pis
            sb.Append("""")
            sb.Append(pi.Name.ToLower)
            sb.Append(""",")
        Next
        Dim rst = sb.ToString()
        If rst.Last() = "," Then
            rst = rst.Substring(0, rst.Length - 1)
        End If
        Return rst
    End Function
    ''' <summary>
    ''' Yields one quoted desc per property, with an empty pair of quotes where DescAttribute is
    ''' absent. With A described as x and B undescribed, the result is "x","".
    ''' </summary>
    Public Function DescString(Of T)(p As T) As String
        Dim sb As New StringBuilder
        Dim target = Activator.CreateInstance(Of T)()
        Dim pis As PropertyInfo() = target.GetType.GetProperties
        For Each pi As PropertyInfo In pis
            Dim attributes() As Object = pi.GetCustomAttributes(GetType(DescAttribute), True)
            If attributes Is Nothing OrElse attributes.Count = 0 Then
                sb.Append("""")
                sb.Append("""")
                sb.Append(",")
            Else
                Dim dp As DescAttribute = attributes(0)
                sb.Append("""")
                sb.Append(dp.desc)
                sb.Append("""")
                sb.Append(",")
            End If
        Next
        Dim rst = sb.ToString()
        If rst.Last() = "," Then
            rst = rst.Substring(0, rst.Length - 1)
        End If
        Return rst
    End Function
    ''' <summary>
    ''' Adds one entry per property, with an empty string where there is no DescAttribute. The array
    ''' therefore has as many entries as PropertyList returns for the same T.
    ''' </summary>
    Public Function DescList(Of T)(p As T) As String()
        Dim rst As New List(Of String)
        Dim target = Activator.CreateInstance(Of T)()
        Dim pis As PropertyInfo() = target.GetType.GetProperties
        For Each pi As PropertyInfo In pis
            Dim attributes() As Object = pi.GetCustomAttributes(GetType(DescAttribute), True)
            If attributes Is Nothing OrElse attributes.Count = 0 Then
                rst.Add("")
            Else
                Dim dp As DescAttribute = attributes(0)
                rst.Add(dp.desc)
            End If
        Next
        Return rst.ToArray()
    End Function
    ''' <summary>
    ''' Same shape as DescList, but takes memo instead of desc, with an empty string for properties
    ''' without the attribute.
    ''' </summary>
    Public Function MemoList(Of T)(p As T) As String()
        Dim rst As New List(Of String)
        Dim target = Activator.CreateInstance(Of T)()
        Dim pis As PropertyInfo() = target.GetType.GetProperties
        For Each pi As PropertyInfo In pis
            Dim attributes() As Object = pi.GetCustomAttributes(GetType(DescAttribute), True)
            If attributes Is Nothing OrElse attributes.Count = 0 Then
                rst.Add("")
            Else
                Dim dp As DescAttribute = attributes(0)
                rst.Add(dp.memo)
            End If
        Next
        Return rst.ToArray()
    End Function

    ''' <summary>
    ''' For each public property of src, every destination property whose name matches
    ''' case-insensitively gets its value. A type mismatch or read-only target is logged or skipped
    ''' for that property only. A throwing getter on src is not caught here.
    ''' </summary>
    Public Function CopyDataByPropertyName(Of T)(src As Object, dst As T) As T
        Dim propertyInfoes As PropertyInfo() = src.GetType.GetProperties()
        For Each propertyInfo As PropertyInfo In propertyInfoes
            Dim resultInstance = propertyInfo.GetValue(src, Nothing)

            Dim pis As PropertyInfo() = dst.GetType.GetProperties()
            For Each pi As PropertyInfo In pis
                If pi.Name.ToLower = propertyInfo.Name.ToLower Then
                    Try
                        If pi.CanWrite Then
                            pi.SetValue(dst, resultInstance, Nothing)
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "CopyDataByPropertyName")
                    End Try
                End If
            Next
        Next
        Return dst
    End Function

    ''' <summary>
    ''' Unlike the generic overload, the source value is read only for matching names, and inside
    ''' the inner Try. A failing getter is therefore logged and copying continues. Nothing for
    ''' either argument lands in the outer catch.
    ''' </summary>
    Public Sub CopyDataByPropertyName(fromA As Object, toB As Object)
        Try
            Dim fromAA As PropertyInfo() = fromA.GetType.GetProperties()
            For Each propertyInfo As PropertyInfo In fromAA
                Dim pis As PropertyInfo() = toB.GetType.GetProperties()
                For Each pi As PropertyInfo In pis
                    If pi.Name.ToLower = propertyInfo.Name.ToLower Then
                        Try
                            If pi.CanWrite Then
                                pi.SetValue(toB, propertyInfo.GetValue(fromA, Nothing), Nothing)
                            End If

                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CopyDataByPropertyName")
                        End Try
                    End If
                Next
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CopyDataByPropertyName")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first public property whose name matches pName ignoring case, or Nothing when
    ''' none does or t is Nothing.
    ''' </summary>
    Public Function GetPropertyByPropertyByName(t As Type, pName As String) As PropertyInfo
        Try
            Dim pinfos As PropertyInfo() = t.GetProperties()
            For Each pinfo As PropertyInfo In pinfos
                If pinfo.Name.ToLower = pName.ToLower Then
                    Return pinfo
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPropertyByPropertyByName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the value of the first property matching pName ignoring case. Nothing is returned
    ''' both for a missing property and for a property whose value is Nothing.
    ''' </summary>
    Public Function GetDataByPropertyByName(Of T)(src As T, pName As String) As Object
        Try
            Dim propertyInfoes As PropertyInfo() = src.GetType.GetProperties()
            For Each propertyInfo As PropertyInfo In propertyInfoes
                If propertyInfo.Name.ToLower = pName.ToLower Then
                    Return propertyInfo.GetValue(src)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDataByPropertyByName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup as the overload above, with the arguments in the opposite order.
    ''' </summary>
    Public Function GetDataByPropertyByName(Of T)(pName As String, src As T) As Object
        Try
            Dim propertyInfoes As PropertyInfo() = src.GetType.GetProperties()
            For Each propertyInfo As PropertyInfo In propertyInfoes
                If propertyInfo.Name.ToLower = pName.ToLower Then
                    Return propertyInfo.GetValue(src)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDataByPropertyByName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' pinfo is set only when a property matches and is left unchanged otherwise. Callers can test
    ''' it to tell a missing property from one whose value is Nothing.
    ''' </summary>
    Public Function GetDataByPropertyByName(Of T)(src As T, pName As String, ByRef pinfo As PropertyInfo) As Object
        Try
            Dim propertyInfoes As PropertyInfo() = src.GetType.GetProperties()
            For Each propertyInfo As PropertyInfo In propertyInfoes
                If propertyInfo.Name.ToLower = pName.ToLower Then
                    pinfo = propertyInfo
                    Return propertyInfo.GetValue(src)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDataByPropertyByName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Names keep their declared case, unlike PropertyList, and come from the runtime type of src.
    ''' A Nothing src throws to the caller.
    ''' </summary>
    Public Function GetPropertyNamesList(Of T)(src As T) As List(Of String)
        Dim propertyList As New List(Of String)
        Dim piA As PropertyInfo() = src.GetType.GetProperties
        For Each pi As PropertyInfo In piA
            If pi.MemberType = MemberTypes.Property Then
                propertyList.Add(pi.Name)
            End If
        Next
        Return propertyList
    End Function

    ''' <summary>
    ''' 转换类为字符串（name:value,...）
    ''' </summary>
    Public Function ConvertClassToString(Of T)(ti As T) As String
        ' Each property becomes name:value using the value's string form, so Nothing prints as an
        ' empty string. Name="a" and Age=3 give Name:a,Age:3.
        Dim sb As New StringBuilder
        Dim pisA As PropertyInfo() = ti.GetType.GetProperties
        For Each tpi As PropertyInfo In pisA
            Dim objVal = tpi.GetValue(ti, Nothing)
            sb.AppendFormat("{0}:{1},", tpi.Name, objVal)
        Next
        ' The trailing comma is dropped. A type with no public properties returns an empty string.
        If sb.Length > 0 Then
            Return sb.ToString(0, sb.Length - 1)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' toB must not be Nothing, since GetType is called on it first. propertyValue is converted by
    ''' ChangeType to the property's type. A failed conversion or set is logged and leaves that
    ''' property as it was.
    ''' </summary>
    Public Sub SetPropertyValue(Of T)(ByRef toB As T, propertyName As String, propertyValue As String)
        Dim pis As PropertyInfo() = toB.GetType.GetProperties()
        ' A structure is set on one box and copied back at the end. The box is passed typed as
        ' ValueType, because VB passes a copy of a boxed structure held in an Object.
        Dim boxed As Object = toB
        For Each pi As PropertyInfo In pis
            If pi.Name.ToLower = propertyName.ToLower Then
                Try
                    If pi.CanWrite AndAlso TypeOf boxed Is ValueType Then
                        pi.SetValue(DirectCast(boxed, ValueType), ChangeType(propertyValue, pi.PropertyType), Nothing)
                    ElseIf pi.CanWrite Then
                        pi.SetValue(boxed, ChangeType(propertyValue, pi.PropertyType), Nothing)
                    End If

                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetPropertyValue")
                End Try
            End If
        Next
        ' For a class, boxed is the same reference as toB, so this assignment changes nothing. For
        ' a structure it writes the modified copy back to the caller's variable.
        toB = DirectCast(boxed, T)
    End Sub

End Module
