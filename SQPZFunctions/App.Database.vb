Namespace Appli
    Partial Public Module App

        ''' <summary>Creates the program's tables, start-up rows, functions and procedures (Schema.sql) when they are missing.</summary>
        Public Sub Update_DataBase()
            If General.Pold Is Nothing OrElse General.Pold.Username = "" Then Return
            If Isnull(General.Pold.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'POLYMENU3'", True), 0) > 0 Then Return
            Using S As New IO.StreamReader(GetType(App).Assembly.GetManifestResourceStream("SQPZFunctions.Schema.sql"))
                General.Pold.ExecuteQueries(S.ReadToEnd)
            End Using
        End Sub

    End Module
End Namespace
