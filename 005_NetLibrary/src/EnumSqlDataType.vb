''' <summary>
''' SQLite stores only INTEGER, REAL, TEXT and BLOB, plus NULL. The other members are conventions
''' mapped onto those, e.g. Boolean as INTEGER 0 or 1.
''' </summary>
Public Enum EnumSqlDataType As Byte ' sqllite 的 数据类型
    sqlLite_Integer = 0

    ''' <summary>
    ''' 是一个实数类型，有些数据库中称为DOUBLE。
    ''' </summary>
    sqlLite_REAL = 1

    ''' <summary>
    ''' literal
    ''' </summary>
    sqlLite_TEXT = 2

    ''' <summary>
    ''' BLOB
    ''' </summary>
    sqlLite_BLOB = 3

    ''' <summary>
    ''' 未内置，用Integer 0 1 代替
    ''' </summary>
    sqlLite_Boolean = 4

    ''' <summary>
    ''' 物理内码动态获取 所有DateTime->DateTime.Ticks Double->DateStr
    ''' </summary>
    sqlLite_DATETIME = 5

    ''' <summary>
    ''' sqlLite_Decimal
    ''' </summary>
    sqlLite_Decimal = 6

    sqlLite_Double = 7

    ''' <summary>
    ''' sqlLite_VARCHAR
    ''' </summary>
    sqlLite_VARCHAR = 8
End Enum
