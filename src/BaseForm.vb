' Saves and restores a form's desktop bounds and maximized state in the application config, keyed
' by the screen layout from GetScreenDim and by IdSave. LoadDim runs on Load and SaveDim on
' FormClosing; LoadDim falls back to the form Name when IdSave is empty, which gives SaveDim a key
' later. Forms without a border, or with DontSavePosition set, are neither stored nor restored.
Imports System.Windows.Forms

Public Class BaseForm
    Inherits Form

    Public DontSavePosition As Boolean = False
    Public Sub SaveDim()
        If FormBorderStyle = FormBorderStyle.None Or DontSavePosition Then Exit Sub
        If IdSave = "" Then Exit Sub
        ' A minimized form is also stored as "M", so it reopens maximized; a saved entry looks
        ' like "10,20,800,600,M".
        Dim Max As String = If(WindowState = FormWindowState.Maximized Or WindowState = FormWindowState.Minimized, "M", "")
        Appli.App.SetConfigElement("WindowsDim/" & GetScreenDim() & "/" & IdSave, DesktopBounds.X.ToString & "," & DesktopBounds.Y.ToString & "," & DesktopBounds.Width.ToString & "," & DesktopBounds.Height.ToString & "," & Max)
    End Sub
    ''' <summary>
    ''' retrieve dimension and position in the Config file.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadDim()
        If FormBorderStyle = FormBorderStyle.None Or DontSavePosition Then Exit Sub
        StartPosition = FormStartPosition.Manual
        If IdSave = "" Then IdSave = Name
        Dim Result As String = ""
        ' Holding Shift while the form loads ignores the saved entry, so the form keeps its
        ' designed bounds.
        If Not My.Computer.Keyboard.ShiftKeyDown Then Result = Appli.App.GetConfigElement("WindowsDim/" & GetScreenDim() & "/" & IdSave, "")
        If Result <> "" Then
            Dim T() As String = Result.Split(","c)
            Dim Maximized As Boolean = False
            If T.Length = 5 Then Maximized = T(4) = "M"
            If T(0) = "Maximize" Then ' Pour le HomeForm
                FormSetBounds(Me, 0, 0, 100, 100, True)
            Else
                FormSetBounds(Me, T(0), T(1), T(2), T(3), Maximized)
            End If
        End If
    End Sub

    Private Sub BaseForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveDim()
    End Sub

    Private Sub BaseForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadDim()
    End Sub

    Private _IdSave As String
    ''' <summary>
    ''' Identifiant unique utiliser pour sauvegarder les dimentions de la form.
    ''' </summary>
    Public Property IdSave() As String
        Get
            Return _IdSave
        End Get
        Set(ByVal sa As String)
            _IdSave = sa
        End Set
    End Property
End Class
