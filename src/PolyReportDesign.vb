' Displays reports inside the tabs of a user control, either as a PolyReportBuild surface built
' from a report Id or as a PDF file shown in a WebView2. Both LoadData overloads first store their
' arguments in the shared fields (Id, Filter, DrParam, PrintUserParams). They then remove the
' existing tab pages and add one new page. The Id overload hands off to AddTab and LoadPrb, which
' read those fields, while the file overload fills the page with a fresh WebView2 itself.
' GetFilename turns a template into a full path ending in .PDF.
Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.PolyReport
Imports System.IO
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Xml.Linq

Partial Public Class PolyReportDesign

    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Btn_FontMoins As Button
    Friend WithEvents Btn_FontPlus As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Btn_PasteUnder As Button
    Friend WithEvents Btn_PasteRight As Button
    Friend WithEvents Btn_Paste As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Btn_Copy As Button
    Friend WithEvents Btn_Cut As Button
    Friend WithEvents BtnRecup As Button
    Friend WithEvents TS_Drawing As ToolStripMenuItem
    Friend WithEvents Btn_Justify As Button
    Friend WithEvents Pdoc As PrintDocument

    Public StartWithAction As Boolean = False
    Public CallPolymorphe As Polymorphe
    Public XmlAction As XmlElement
    Public Id As String

    Public ActionNumber As Short

    Public IsNewReport As Boolean = False

    Private Filter As String
    Private XmlDoc As XmlDocument = New XmlDocument()
    Private DrAction As DataRow
    Private DrParam As DataRow
    Private PrintUserParams As String
    Private FileName As String
    Private Create As Boolean
    Private WithEvents Wb As WebView2
    Private xField As XElement =
        <polygrid>
            <columns>
                <column field="{name}" width="*"></column>
            </columns>
        </polygrid>
    Public CloseApplication As Boolean = False

    Public Sub New(_XmlAction As XmlElement, Optional _ActionNumber As Short = 0)
        ' Pdoc is created before InitializeComponent runs.
        Me.Pdoc = New Printing.PrintDocument()
        InitializeComponent()
        XmlAction = _XmlAction
        ActionNumber = _ActionNumber
        Sp.Panel1.BackColor = Color.DimGray

        ' The font list is filled only when it is empty, with the name of each installed font
        ' family.
        If Cb_Font.Items.Count = 0 Then
            For Each ff As FontFamily In FontFamily.Families
                Cb_Font.Items.Add(ff.Name)
            Next
        End If
    End Sub

    Public Function LoadData(Id As String, Filter As String, Optional NewTab As Boolean = False,
                         Optional Create As Boolean = False, Optional DrParam As DataRow = Nothing,
                         Optional PrintUserParams As String = Nothing) As Boolean

        Me.Id = Id
        Me.Create = Create
        Me.Filter = Filter
        Me.DrParam = DrParam
        Me.PrintUserParams = PrintUserParams

        ' Puts the close-preview button at the top-right corner of Tc, 2 pixels in from its right
        ' edge.
        Me.Btn_ClosePreview.Location = New Point(Me.Tc.Left + Me.Tc.Width - Me.Btn_ClosePreview.Width - 2,
                                                 Me.Tc.Top)
        Me.Btn_ClosePreview.Visible = True
        Me.Btn_ClosePreview.BringToFront()

        ' An empty Id goes to NewPolyReport and no tab is added here; a non-empty Id adds a tab
        ' through AddTab.
        If Id = "" Then
            Return NewPolyReport()
        Else
            ' When NewTab is True, the existing tabs are kept and the new report is added beside
            ' them.
            If Not NewTab Then
                Try

                    ' The loop runs from the last page to the first so that RemoveAt does not
                    ' shift the indexes still to be visited. Any exception raised while clearing
                    ' is swallowed and loading continues.
                    For i As Short = Me.Tc.TabPages.Count - 1 To 0 Step -1
                        If Me.Tc.TabPages(i).Controls.Count > 0 Then _
                            Me.Tc.TabPages(i).Controls(0).Dispose()
                        Me.Tc.TabPages.RemoveAt(i)
                    Next
                Catch
                End Try
            End If
            Return AddTab(Id, Create, DrParam)
        End If

    End Function

    Public Function LoadData(Id As String, Filter As String, FileName As String, DrAction As DataRow,
                             DrParam As DataRow, PrintUserParam As String) As Boolean
        Me.Id = Id
        Me.Filter = Filter
        Me.FileName = FileName
        Create = False
        Me.DrAction = DrAction
        Me.DrParam = DrParam
        Me.PrintUserParams = PrintUserParam

        Me.Btn_ClosePreview.Location = New Point(Me.Tc.Left + Me.Tc.Width - Me.Btn_ClosePreview.Width - 2,
                                                 Me.Tc.Top)
        Me.Btn_ClosePreview.Visible = True
        Me.Btn_ClosePreview.BringToFront()

        Try
            For i As Short = Me.Tc.TabPages.Count - 1 To 0 Step -1
                If Me.Tc.TabPages(i).Controls.Count > 0 Then _
                    Me.Tc.TabPages(i).Controls(0).Dispose()
                Me.Tc.TabPages.RemoveAt(i)
            Next
        Catch
        End Try

        Dim strId As String = PDF.GetStringIdPrint(FileName)
        Appli.App.GetConfigElement(strId, "")

        ' All pages were removed above, so this page is index 0, which is the one SetTitle
        ' renames.
        Me.Tc.TabPages.Add(Id)
        SetTitle()
        Me.Tc.SelectedTab = Me.Tc.TabPages(Me.Tc.TabPages.Count - 1)
        ' A white default background is replaced by light gray; any other default colour is used
        ' as it is.
        Me.Tc.SelectedTab.BackColor = _
            If(DefaultBackColorPolymorphe = Color.White, Color.LightGray, DefaultBackColorPolymorphe)
        Me.Pnl_CreateMode.Visible = False
        Me.Sp.Panel2Collapsed = True

        ' The previous WebView2 is closed before a new one takes its place in the field.
        CloseWb(Wb)
        Me.Wb = New WebView2() With {
            .Dock = DockStyle.Fill
        }
        LoadWb(Wb, FileName)

        Me.Tc.SelectedTab.Controls.Add(Me.Wb)
        AddHandler Wb.KeyDown, AddressOf Wb_KeyDown
        BtnRecupActive()

        ' The zoom factor comes from configuration and defaults to 2 when no value is set.
        Dim ZoomFactor As Decimal = Appli.App.GetConfigElement("WebView2_ZoomFactor", 2)
        Wb.ZoomFactor = ZoomFactor

        Return True

    End Function

    Private Sub SetTitle()

        Me.Tc.TabPages(0).Text = Id

    End Sub

    Public Function AddTab(Id As String, Create As Boolean, DrParam As DataRow) As Boolean

        Me.Tc.TabPages.Add(Id)
        Me.Tc.SelectedTab = Me.Tc.TabPages(Me.Tc.TabPages.Count - 1)
        Me.Tc.SelectedTab.BackColor =
            If(DefaultBackColorPolymorphe = Color.White, Color.LightGray, DefaultBackColorPolymorphe)
        Return LoadPrb(Id, Filter, Create, DrParam, PrintUserParams)

    End Function

    Private Function LoadPrb(Id As String, Filter As String, Create As Boolean,
                         Optional DrParam As DataRow = Nothing, Optional PrintUserParams As String = Nothing) _
                         As Boolean

        ' The Create flag decides whether empty data is acceptable, as checked just below.
        Dim PrMain As New PolyReportBuild(Me, Id, Pols.CurrentPol, Filter, Create, DrParam, PrintUserParams, Nothing, 0)

        ' Outside create mode, missing data or zero rows returns False before any control is
        ' added. The tab that AddTab already added stays empty.
        If Not Create Then
            If PrMain.PrMain.Datas Is Nothing Then
                Return False
            End If
            If PrMain.PrMain.Datas.Rows.Count = 0 Then
                Return False
            End If
        End If

        ' The two scroll bars are added to the page before the report itself.
        Me.Tc.SelectedTab.Controls.Add(PrMain.Vs)
        Me.Tc.SelectedTab.Controls.Add(PrMain.Hs)
        Me.Tc.SelectedTab.Controls.Add(PrMain)

        ' These handlers pass selection, save and sub-report requests from the report to this
        ' control.
        AddHandler PrMain.ObjectSelection, AddressOf Prb_ObjectSelection
        AddHandler PrMain.DoSaveEvent, AddressOf Prb_DoSaveEvent
        AddHandler PrMain.OpenSubReport, AddressOf Prb_OpenSubReport
        LoadPropertyDocument(Prb.Doc.SelectSingleNode("polyreport/params"))
        BtnRecupActive()

        Return True
    End Function

    Public Function GetFilename(Filename As String) As String

        If Me.CallPolymorphe IsNot Nothing Then
            If CallPolymorphe.CurrentDr IsNot Nothing Then

                ' The template is resolved against the current row of CallPolymorphe only when
                ' both that object and its row exist.
                Filename = ReplaceAccodanceAndExecuteSQL(CallPolymorphe, CallPolymorphe?.CurrentDr, Filename, False, False, Nothing, Nothing, False, True)
            End If
        End If

        If Filename = "" Then
            Filename = Application.StartupPath + "\Document.PDF"
        End If

        ' The first two characters, such as a drive letter and its colon, are kept as they are, so
        ' only the rest is cleaned. For example, "Inv: 3/4" on Windows becomes "Inv- 3-4".
        Dim FilenameP1 = Filename.Substring(0, 2)
        Dim FilenameP2 = Filename.Substring(2)
        FilenameP2 = FilenameP2.Replace("/", If(IO.Path.DirectorySeparatorChar = "/"c, "/", "-")).Replace("""", "-").Replace(":", "-").Replace("*", "-") _
                               .Replace("?", "-").Replace("<", "-").Replace(">", "-").Replace("|", "-")
        Filename = FilenameP1 + FilenameP2

        ' A name with no directory separator is placed in the Temp folder under the startup path.
        ' For example, "Inv- 3-4" becomes StartupPath\Temp\Inv- 3-4.PDF.
        If Not Filename.Contains("\") AndAlso Not Filename.Contains(IO.Path.DirectorySeparatorChar) Then Filename = Application.StartupPath + "\Temp\" + Filename

        ' The check ignores case, so a name already ending in ".pdf" or ".PDF" gets no second
        ' extension.
        If Not Filename.ToLower.EndsWith(".pdf") Then
            Filename = Filename + ".PDF"
        End If

        Return Filename

    End Function

    Private Sub PrNew_ProgressChanged(Message As String, Progress As Integer)
        ' An empty message keeps the previous wait text, while the progress value is always
        ' updated.
        PolyWaitMsg =
            If(Message = "", PolyWaitMsg, Message)
        PolyWaitProgress = Progress

    End Sub
End Class
