''' <summary>
''' A folder of tab-delimited text files used as a database; each file is a table named like [Data#txt].
''' </summary>
Public Class clsDBText
    Inherits clsDBSQLite

    Public Overrides Function Clone() As clsDB
        Dim new_db As clsDB = New clsDBText
        CloneSelf(new_db)
        Return new_db
    End Function

End Class

''' <summary>
''' A folder of comma-delimited files used as a database; each file is a table named like [Data#csv].
''' </summary>
Public Class clsDBCsv
    Inherits clsDBText

    Public Overrides Function Clone() As clsDB
        Dim new_db As clsDB = New clsDBCsv
        CloneSelf(new_db)
        Return new_db
    End Function

End Class
