Imports SQPZFunctions.Appli

' A fresh database on the SQL Server stand-in, in a temporary folder, with the program's schema;
' General.Pold points at it.
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "sqpx-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Pd As PolyData

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("SQLSTANDIN_DATA", Folder)
        Dim Master As New PolyData("127.0.0.1", "master", "sa", "Secret1", False)
        Master.ExecuteQuery("CREATE DATABASE SQPX_TEST", True)
        Pd = New PolyData("127.0.0.1", "SQPX_TEST", "sa", "Secret1", False)
        General.Pold = Pd
        App.Update_DataBase()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        General.Pold = Nothing
        Try
            IO.Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
