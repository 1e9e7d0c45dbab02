' Zastępczy dostawca ADO.NET (stand-in) w miejscu SQL Server: połączenia Npgsql z PostgreSQL, polecenia
' przepisywane z T-SQL tylko tam, gdzie parser PostgreSQL go nie przyjmuje (Polecenie.Przepisz).
' Rejestrowany w App.config (system.data, invariant JK.SqlZastepczy); program go nie referuje.

Public NotInheritable Class Fabryka
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New Fabryka

    Public Overrides Function CreateConnection() As DbConnection
        Return New NpgsqlConnection
    End Function

    Public Overrides Function CreateCommand() As DbCommand
        Return New Polecenie
    End Function

End Class
