' Reads a single column from a DataRow or an IDataReader and replaces a database NULL with a fixed
' default: an empty string, 0, False, a fixed DateTime, or 66 for the VehicleType column. Most
' helpers come as a pair of overloads, one for each source, with the same logic. With Option
' Strict Off, the non-NULL branches return the raw column Object and rely on late-bound conversion
' to the declared return type. A value that cannot convert therefore throws, unless the helper
' wraps the read in Try/Catch. The calls share no state, so they can be made in any order.
Option Strict Off
Option Explicit On

Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient

Public Module ModuleIsDBNull

    ''' <summary>
    ''' Trims the value, so "  ab " returns "ab". A NULL, or a value made only of spaces, comes back
    ''' as a zero-length string.
    ''' </summary>
    Public Function isStrDbNull(ByVal prow As DataRow, ByVal colName As String) As String
        Dim s As String = String.Empty
        If (IsDBNull(prow(colName))) Then
            s = ""
        Else
            s = Trim(prow.Item(colName))
        End If
        If (s.Length = 0) Then s = ""
        Return s
    End Function

    ''' <summary>
    ''' Gives the same results as isStrDbNull, because "" and String.Empty are equal strings.
    ''' </summary>
    Public Function isStrDbNullReturnEmpty(ByVal prow As DataRow, ByVal colName As String) As String
        Dim s As String = String.Empty
        If (IsDBNull(prow(colName))) Then
            s = String.Empty
        Else
            s = Trim(prow.Item(colName))
        End If
        If (s.Length = 0) Then s = String.Empty
        Return s
    End Function

    ''' <summary>
    ''' Same as the DataRow overload, but it indexes the reader by column name, so the column must
    ''' exist in the current result row.
    ''' </summary>
    Public Function isStrDbNullReturnEmpty(ByVal reader As IDataReader, ByVal colName As String) As String
        Dim s As String = String.Empty
        If (IsDBNull(reader(colName))) Then
            s = String.Empty
        Else
            s = Trim(reader(colName))
        End If
        If (s.Length = 0) Then s = String.Empty
        Return s
    End Function

    Public Function isStrDbNull(ByVal reader As IDataReader, ByVal colName As String) As String
        Dim s As String = String.Empty
        If (IsDBNull(reader(colName))) Then
            s = ""
        Else
            s = Trim(reader(colName))
        End If
        If (s.Length = 0) Then s = ""
        Return s
    End Function

    ''' <summary>
    ''' Returns 66 for NULL, for text that is blank after trimming, or for any exception, such as a
    ''' missing column or a value that cannot become an Integer. Otherwise the stored value converts
    ''' to Integer, so a stored 5 returns 5.
    ''' </summary>
    Public Function isVtypeDbNull(ByVal prow As DataRow) As Integer
        Try
            If (IsDBNull(prow("VehicleType"))) Then
                Return 66
            ElseIf (Trim(prow.Item("VehicleType")).Length = 0) Then
                Return 66
            Else
                Return prow.Item("VehicleType")
            End If
        Catch ex As Exception
            Return 66
        End Try
    End Function

    Public Function isVtypeDbNull(ByVal reader As IDataReader) As Integer
        Try
            ' Reads the column once into vType and tests that copy, instead of indexing the reader
            ' again for each check.
            Dim vType As Object = reader("VehicleType")
            If (IsDBNull(vType)) Then
                Return 66
            ElseIf (Trim(vType).Length = 0) Then
                Return 66
            Else
                Return vType
            End If
        Catch ex As Exception
            Return 66
        End Try
    End Function

    ''' <summary>
    ''' Removes every hyphen after trimming, so " 12-34-56 " becomes "123456". A NULL returns an
    ''' empty string.
    ''' </summary>
    Public Function isPhoneStrDbNull(ByVal reader As IDataReader, ByVal colName As String) As String
        Dim s As String = String.Empty
        If (IsDBNull(reader(colName))) Then
            s = ""
        Else
            s = Trim(reader(colName))
        End If
        s = s.Replace("-", "")
        If (s.Length = 0) Then s = ""
        Return s
    End Function

    Public Function isIntDbNull(ByVal prow As DataRow, ByVal colName As String) As Integer
        If (IsDBNull(prow(colName))) Then
            Return 0
        Else
            Return prow.Item(colName)
        End If
    End Function

    ''' <summary>
    ''' Also returns 0 when the column holds a String, so numeric text such as "12" gives 0. The
    ''' DataRow overload has no such check and would convert "12" to 12.
    ''' </summary>
    Public Function isIntDbNull(ByVal reader As IDataReader, ByVal colName As String) As Integer
        If (IsDBNull(reader(colName))) Then
            Return 0
        ElseIf (VarType(reader(colName)) = VariantType.String) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

    ''' <summary>
    ''' The NULL case returns 0. Any other value converts implicitly to Single, and non-numeric text
    ''' throws an InvalidCastException.
    ''' </summary>
    Public Function isSingleDbNull(ByVal reader As IDataReader, ByVal colName As String) As Single
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

    Public Function isSingleDbNull(ByVal reader As DataRow, ByVal colName As String) As Single
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

    ''' <summary>
    ''' Same pattern for Double. The value is returned as-is after the conversion, with no rounding.
    ''' </summary>
    Public Function isDoubleDbNull(ByVal reader As IDataReader, ByVal colName As String) As Double
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

#Region "新增方法"

    ''' <summary>
    ''' Converts to Decimal. A stored Double passes through that conversion as well.
    ''' </summary>
    Public Function isDecimalDbNull(ByVal reader As IDataReader, ByVal colName As String) As Decimal
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

#End Region

    Public Function isDoubleDbNull(ByVal reader As DataRow, ByVal colName As String) As Double
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

#Region "新增方法"

    Public Function isDecimalDbNull(ByVal reader As DataRow, ByVal colName As String) As Decimal
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

#End Region

    ''' <summary>
    ''' A stored 300 lies outside the Byte range of 0 to 255, so the conversion throws an
    ''' OverflowException, which this helper does not catch.
    ''' </summary>
    Public Function isByteDbNull(ByVal reader As IDataReader, ByVal colName As String) As Byte
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

    Public Function isByteDbNull(ByVal reader As DataRow, ByVal colName As String) As Byte
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

    ''' <summary>
    ''' UInt16 takes 0 to 65535, so a negative stored value such as -1 throws an OverflowException.
    ''' </summary>
    Public Function isUshortDbNull(ByVal reader As IDataReader, ByVal colName As String) As UInt16
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

    Public Function isUshortDbNull(ByVal reader As DataRow, ByVal colName As String) As UInt16
        If (IsDBNull(reader(colName))) Then
            Return 0
        Else
            Return reader(colName)
        End If
    End Function

    ''' <summary>
    ''' A NULL, a missing column, or a value that cannot convert to DateTime all return the same
    ''' fixed fallback DateTime, because the Catch builds it too.
    ''' </summary>
    Public Function isDateDbNull(ByVal prow As DataRow, ByVal colName As String) As DateTime
        Try
            If (IsDBNull(prow(colName))) Then
                Return New DateTime(1970, 1, 1, 0, 0, 0)
            Else
                Return prow.Item(colName)
            End If
        Catch ex As Exception
            Return New DateTime(1970, 1, 1, 0, 0, 0)
        End Try
    End Function

    ''' <summary>
    ''' IsDate also accepts strings that parse as dates, so such text converts to a DateTime. A
    ''' non-date value returns the fallback without raising an exception.
    ''' </summary>
    Public Function isDateDbNull(ByVal reader As System.Data.IDataReader, ByVal colName As String) As DateTime
        Try
            Dim minTime As New DateTime(1970, 1, 1, 0, 0, 0)
            If (IsDBNull(reader(colName))) Then
                Return minTime
            ElseIf (IsDate(reader(colName))) Then
                Return reader(colName)
            Else
                Return minTime
            End If
        Catch ex As Exception
            Return New DateTime(1970, 1, 1, 0, 0, 0)
        End Try
    End Function

    ''' <summary>
    ''' A NULL returns False. Other values convert implicitly, so a stored nonzero number gives True
    ''' and 0 gives False.
    ''' </summary>
    Public Function isBooleanDbNull(ByVal prow As DataRow, ByVal colName As String) As Boolean
        If (IsDBNull(prow(colName))) Then
            Return False
        Else
            Return prow.Item(colName)
        End If
    End Function

    ''' <summary>
    ''' Same rule as the DataRow overload. The local starts at False, and only a non-NULL value
    ''' overwrites it.
    ''' </summary>
    Public Function isBooleanDbNull(ByVal reader As IDataReader, ByVal colName As String) As Boolean
        Dim s As Boolean = False
        If (IsDBNull(reader(colName))) Then
            s = False
        Else
            s = reader(colName)
        End If
        Return s
    End Function

End Module
