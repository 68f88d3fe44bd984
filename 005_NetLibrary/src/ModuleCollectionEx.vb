''' <summary>
''' Comparers for LINQ and list operations. CommonEqualityComparer judges objects by a caller-chosen
''' key, and the Distinct extension uses it to drop items with repeated keys. The two fixed-hash
''' comparers put every item in one hash bucket, so Equals alone decides matches. IListComparer
''' sorts by a property named at construction, found through reflection, choosing a comparison by
''' the property's type and negating it for descending order.
''' </summary>
Public Class CommonEqualityComparer(Of T, V)
    Implements IEqualityComparer(Of T)
    Private keySelector As Func(Of T, V)
    Public Sub New(ks As Func(Of T, V))

        keySelector = ks

    End Sub
    Public Overloads Function Equals(x As T, y As T) As Boolean Implements IEqualityComparer(Of T).Equals
        ' Equals and GetHashCode both go through keySelector and the key type's default comparer,
        ' so items with equal keys also hash alike, as hashed collections require.
        Return EqualityComparer(Of V).Default.Equals(keySelector(x), keySelector(y))
    End Function

    Public Overloads Function GetHashCode(obj As T) As Integer Implements IEqualityComparer(Of T).GetHashCode
        Return EqualityComparer(Of V).Default.GetHashCode(keySelector(obj))
    End Function

End Class


Public Class EqualsCompare
    Implements IEqualityComparer(Of String)
    Public Overloads Function Equals(x As String, y As String) As Boolean Implements IEqualityComparer(Of String).Equals
        ' Lower-casing both sides makes the comparison case-insensitive, so "ABC" equals "abc".
        Return x.ToLower.Equals(y.ToLower)
    End Function

    Public Overloads Function GetHashCode(obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
        ' A constant hash keeps case variants in the same bucket, which a case-sensitive string
        ' hash would separate.
        Return 0
    End Function
End Class
Public Class EqualsCompareExact(Of T)
    Implements IEqualityComparer(Of T)
    Public Overloads Function Equals(x As T, y As T) As Boolean Implements IEqualityComparer(Of T).Equals
        Return x.Equals(y)
    End Function

    Public Overloads Function GetHashCode(obj As T) As Integer Implements IEqualityComparer(Of T).GetHashCode
        Return 0
    End Function
End Class

Public Module DistinctExtensions

    <Runtime.CompilerServices.Extension>
    Public Function Distinct(Of T, V)(source As IEnumerable(Of T), keySelector As Func(Of T, V)) As IEnumerable(Of T)

        ' Items whose selected keys are equal count as duplicates, so one item per key remains.
        Return Enumerable.Distinct(source, New CommonEqualityComparer(Of T, V)(keySelector))

    End Function

End Module

''' <summary>
''' 集合类排序器
''' </summary>
''' <typeparam name="T"></typeparam>
Public Class IListComparer(Of T)
    Implements IComparer(Of T)
    Public Property pName As String = ""
    Public Property isAsc As Boolean
    ''' <summary>
    ''' 生成对象的 新实例
    ''' </summary>
    ''' <param name="perpertyName">排序字段</param>
    ''' <param name="sortAsc">否生序</param>
    Public Sub New(perpertyName As String, sortAsc As Boolean)
        Me.pName = perpertyName
        Me.isAsc = sortAsc
    End Sub
    Dim result As Integer = 0
    Public Function Compare(x As T, y As T) As Integer Implements IComparer(Of T).Compare
        Dim info = GetType(T).GetProperty(pName)
        '只能排序，int,decimal,datetime,string 字段
        result = 0
        ' Dispatches on the uppercased runtime type name: Date appears as DATETIME and Integer as
        ' INT32. Anything else, including nullable types, is compared as a case-insensitive
        ' string.
        Select Case info.PropertyType.Name.ToUpper
            Case "DATE", "DATETIME"
                result = Date.Compare(info.GetValue(x), info.GetValue(y))
            Case "INT32", "INTEGER"
                result = Integer.Parse(info.GetValue(x)).CompareTo(Integer.Parse(info.GetValue(y)))
            Case "DECIMAL"
                result = Decimal.Compare(info.GetValue(x), info.GetValue(y))
            Case Else
                result = String.Compare(info.GetValue(x), info.GetValue(y), True)
        End Select
        ' Descending order negates the result, turning 1 into -1 so larger values come first; ties
        ' stay 0 either way.
        If result = 0 Then
            Return result
        ElseIf isAsc Then
            Return result
        Else
            Return -1 * result
        End If
    End Function
End Class
