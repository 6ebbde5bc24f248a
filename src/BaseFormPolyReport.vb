' Hosts a report design preview beside a vertical command menu in a topmost form. The constructor
' builds a right-docked menu panel as wide as the owner's menu and a fill panel holding the
' preview. It routes the menu's Action and SubMenu events to the owning Polymorphes handlers and
' loads the menu XML chosen by IsNewReport. PrPRev swaps the hosted preview, and closing the form
' clears the owner's BfPolyReport reference.
Imports SQPZFunctions

Public Class BaseFormPolyReport
    Inherits BaseForm

    Public Sub New(ByVal Pols As Polymorphes, ByVal Prev As PolyReportDesign, ByVal IsNewReport As Boolean)

        IdSave = "BaseForm_PolyReport"

        _PrPrev = Prev

        _Pols = Pols
        P1 = New Panel With {
            .Width = Pols.CPMnu.Width,
            .Dock = DockStyle.Right
        }
        P2 = New Panel With {
            .Dock = DockStyle.Fill
        }
        Dim Pmnu As New PolyMenu With {
            .Dock = DockStyle.Fill,
            .ViewDirection = PolyMenu.Direction.Vertical,
            .WidthMenu = Pols.CPMnu.WidthMenu,
            ._HeightLabel = Pols.CPMnu._HeightLabel
        }

        Prev.Btn_ClosePreview.Visible = False
        Prev.Dock = DockStyle.Fill
        AddHandler Pmnu.Action, AddressOf Pols.Action
        AddHandler Pmnu.SubMenu, AddressOf Pols.PMnu_SubMenu
        P1.Controls.Add(Pmnu)
        P2.Controls.Add(Prev)
        ' P2 is added before P1, so the right-docked menu panel takes its edge first and the fill
        ' panel gets the remaining width.
        Me.Controls.Add(P2)
        Me.Controls.Add(P1)
        Me.TopMost = True
        Pmnu.LoadData("System__PolyReport", General.GetXmlElementFromXElement(If(IsNewReport, Appli.App.Xelt("xMenuWebViewPolyReport"), Appli.App.Xelt("xMenuPolyReport"))), True, False)
    End Sub
    Private _PrPrev As PolyReportDesign
    Private _Pols As Polymorphes
    Private P1 As Panel
    Private P2 As Panel
    Public Property PrPRev As Object
        Get
            Return _PrPrev
        End Get
        Set(value As Object)
            _PrPrev = value
            ' Disposes the preview currently hosted before it is dropped; P2 must already hold a
            ' control at index 0, which the constructor ensures.
            P2.Controls(0).Dispose()
            P2.Controls.Clear()
            _PrPrev.Dock = DockStyle.Fill
            P2.Controls.Add(_PrPrev)
        End Set
    End Property

    Private Sub BaseFormPolyReport_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        _Pols.BfPolyReport = Nothing
    End Sub
End Class
