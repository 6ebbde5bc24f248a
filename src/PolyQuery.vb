<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PolyQuery
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the designer components throws.
        Try
            ' The components container is released only on an explicit Dispose; during
            ' finalization other managed objects may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                ' Cmnu was created with Me.components as its container, so this call is what
                ' disposes the context menu and its items.
                components.Dispose()
            End If
        Finally
            ' The base UserControl disposal also disposes the child controls in Controls, which
            ' here are VS and HS.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l’aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l’aide de l’éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyQuery))
        Me.HS = New System.Windows.Forms.HScrollBar()
        Me.VS = New System.Windows.Forms.VScrollBar()
        Me.Cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSModify = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSAddAlias = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSEnDisTrig = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSIdentity = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSIsolate = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsReplaceArobase = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSIsnull = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDepedency = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_ScriptUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu.SuspendLayout()
        Me.SuspendLayout()
        '
        'HS
        '
        Me.HS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HS.Location = New System.Drawing.Point(0, 909)
        Me.HS.Name = "HS"
        Me.HS.Size = New System.Drawing.Size(1454, 21)
        Me.HS.TabIndex = 0
        '
        'VS
        '
        Me.VS.Dock = System.Windows.Forms.DockStyle.Right
        Me.VS.Location = New System.Drawing.Point(1433, 0)
        Me.VS.Name = "VS"
        Me.VS.Size = New System.Drawing.Size(21, 909)
        Me.VS.TabIndex = 1
        '
        'Cmnu
        '
        Me.Cmnu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSCut, Me.TSCopy, Me.TSPaste, Me.ToolStripSeparator1, Me.TSModify, Me.TSOpen, Me.ToolStripSeparator2, Me.TSAddAlias, Me.TSEnDisTrig, Me.TSIdentity, Me.TSIsolate, Me.TsReplaceArobase, Me.TSIsnull, Me.TSDepedency, Me.ToolStripSeparator4, Me.TSUndo, Me.TSRedo, Me.ToolStripSeparator5, Me.TSSearch, Me.Ts_ScriptUpdate})
        Me.Cmnu.Name = "Cmnu"
        Me.Cmnu.Size = New System.Drawing.Size(499, 851)
        '
        'TSCut
        '
        Me.TSCut.Image = CType(resources.GetObject("TSCut.Image"), System.Drawing.Image)
        Me.TSCut.Name = "TSCut"
        Me.TSCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.TSCut.Size = New System.Drawing.Size(498, 48)
        Me.TSCut.Text = "Couper"
        '
        'TSCopy
        '
        Me.TSCopy.Image = CType(resources.GetObject("TSCopy.Image"), System.Drawing.Image)
        Me.TSCopy.Name = "TSCopy"
        Me.TSCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.TSCopy.Size = New System.Drawing.Size(498, 48)
        Me.TSCopy.Text = "Copier"
        '
        'TSPaste
        '
        Me.TSPaste.Image = CType(resources.GetObject("TSPaste.Image"), System.Drawing.Image)
        Me.TSPaste.Name = "TSPaste"
        Me.TSPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.TSPaste.Size = New System.Drawing.Size(498, 48)
        Me.TSPaste.Text = "Coller"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(495, 6)
        '
        'TSModify
        '
        Me.TSModify.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Modify
        Me.TSModify.Name = "TSModify"
        Me.TSModify.Size = New System.Drawing.Size(498, 48)
        Me.TSModify.Text = "Modifier"
        '
        'TSOpen
        '
        Me.TSOpen.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Open
        Me.TSOpen.Name = "TSOpen"
        Me.TSOpen.Size = New System.Drawing.Size(498, 48)
        Me.TSOpen.Text = "Ouvrir"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(495, 6)
        '
        'TSAddAlias
        '
        Me.TSAddAlias.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Plus
        Me.TSAddAlias.Name = "TSAddAlias"
        Me.TSAddAlias.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.TSAddAlias.Size = New System.Drawing.Size(498, 48)
        Me.TSAddAlias.Text = "Ajouter un Alias"
        '
        'TSEnDisTrig
        '
        Me.TSEnDisTrig.Image = Global.Sequoia_PX_NET.My.Resources.Resources.CenterAlign
        Me.TSEnDisTrig.Name = "TSEnDisTrig"
        Me.TSEnDisTrig.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.TSEnDisTrig.Size = New System.Drawing.Size(498, 48)
        Me.TSEnDisTrig.Text = "Enable/Disable Trigger"
        '
        'TSIdentity
        '
        Me.TSIdentity.Image = Global.Sequoia_PX_NET.My.Resources.Resources.CenterAlign
        Me.TSIdentity.Name = "TSIdentity"
        Me.TSIdentity.Size = New System.Drawing.Size(498, 48)
        Me.TSIdentity.Text = "Set Identity On OFF"
        '
        'TSIsolate
        '
        Me.TSIsolate.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Déconnecté
        Me.TSIsolate.Name = "TSIsolate"
        Me.TSIsolate.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.TSIsolate.Size = New System.Drawing.Size(498, 48)
        Me.TSIsolate.Text = "Isoler le code"
        '
        'TsReplaceArobase
        '
        Me.TsReplaceArobase.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Execute
        Me.TsReplaceArobase.Name = "TsReplaceArobase"
        Me.TsReplaceArobase.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.TsReplaceArobase.Size = New System.Drawing.Size(498, 48)
        Me.TsReplaceArobase.Text = "Remplacer les @"
        '
        'TSIsnull
        '
        Me.TSIsnull.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderAll
        Me.TSIsnull.Name = "TSIsnull"
        Me.TSIsnull.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.TSIsnull.Size = New System.Drawing.Size(498, 48)
        Me.TSIsnull.Text = "Implémenter ISNULL"
        '
        'TSDepedency
        '
        Me.TSDepedency.Image = Global.Sequoia_PX_NET.My.Resources.Resources.List_Point
        Me.TSDepedency.Name = "TSDepedency"
        Me.TSDepedency.Size = New System.Drawing.Size(498, 48)
        Me.TSDepedency.Text = "Rechercher les dépendances"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(495, 6)
        '
        'TSUndo
        '
        Me.TSUndo.Image = CType(resources.GetObject("TSUndo.Image"), System.Drawing.Image)
        Me.TSUndo.Name = "TSUndo"
        Me.TSUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.TSUndo.Size = New System.Drawing.Size(498, 48)
        Me.TSUndo.Text = "Annuler"
        '
        'TSRedo
        '
        Me.TSRedo.Image = CType(resources.GetObject("TSRedo.Image"), System.Drawing.Image)
        Me.TSRedo.Name = "TSRedo"
        Me.TSRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.TSRedo.Size = New System.Drawing.Size(498, 48)
        Me.TSRedo.Text = "Refaire"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(495, 6)
        '
        'TSSearch
        '
        Me.TSSearch.Image = CType(resources.GetObject("TSSearch.Image"), System.Drawing.Image)
        Me.TSSearch.Name = "TSSearch"
        Me.TSSearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.TSSearch.Size = New System.Drawing.Size(498, 48)
        Me.TSSearch.Text = "Rechercher"
        '
        'Ts_ScriptUpdate
        '
        Me.Ts_ScriptUpdate.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Parameters
        Me.Ts_ScriptUpdate.Name = "Ts_ScriptUpdate"
        Me.Ts_ScriptUpdate.Size = New System.Drawing.Size(498, 48)
        Me.Ts_ScriptUpdate.Text = "Script de Mise à jour"
        '
        'PolyQuery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(17.0!, 41.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ContextMenuStrip = Me.Cmnu
        Me.Controls.Add(Me.VS)
        Me.Controls.Add(Me.HS)
        Me.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.Name = "PolyQuery"
        Me.Size = New System.Drawing.Size(1454, 930)
        Me.Cmnu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These fields are WithEvents, so Handles clauses attach to whatever instance is assigned;
    ''' assigning a new object moves those handlers to it.
    ''' </summary>
    Friend WithEvents HS As HScrollBar
    Friend WithEvents VS As VScrollBar
    ''' <summary>
    ''' InitializeComponent assigns Cmnu as this control's ContextMenuStrip, so it opens on a
    ''' right-click over the control.
    ''' </summary>
    Friend WithEvents Cmnu As ContextMenuStrip
    Friend WithEvents TSCut As ToolStripMenuItem
    Friend WithEvents TSCopy As ToolStripMenuItem
    Friend WithEvents TSPaste As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSAddAlias As ToolStripMenuItem
    Friend WithEvents TSEnDisTrig As ToolStripMenuItem
    Friend WithEvents TSDepedency As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TSUndo As ToolStripMenuItem
    Friend WithEvents TSRedo As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents TSSearch As ToolStripMenuItem
    ''' <summary>
    ''' The order of these declarations is not the menu order; only the Cmnu.Items.AddRange array
    ''' sets it, where TSModify and TSOpen come right after the first separator.
    ''' </summary>
    Friend WithEvents TSModify As ToolStripMenuItem
    Friend WithEvents TSOpen As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TSIsolate As ToolStripMenuItem
    ''' <summary>
    ''' TSIdentity, like TSModify, TSOpen, TSDepedency and Ts_ScriptUpdate, gets no ShortcutKeys in
    ''' InitializeComponent, so it has no keyboard shortcut.
    ''' </summary>
    Friend WithEvents TSIdentity As ToolStripMenuItem
    Friend WithEvents TsReplaceArobase As ToolStripMenuItem
    ''' <summary>
    ''' F3 is used alone, without the Control modifier that every other shortcut in this menu
    ''' combines with its key.
    ''' </summary>
    Friend WithEvents TSIsnull As ToolStripMenuItem
    Friend WithEvents Ts_ScriptUpdate As ToolStripMenuItem

#Region " Init "
    ''' <summary>
    ''' InitializeComponent does not set this field, so it stays Nothing until assigned.
    ''' </summary>
    Public Pqe As PolyQueryEditor2
    ' User Variables
    Private _TextBefore As String
    Private _TefFindxtAfter As String
    Private _Overx As Single
    Private _Overy As Single
    Private _SelectionStart As Integer
    Private _SelectionLength As Integer
    Private _ReturnSelectionStart As Integer
    Private _SelectionStartMouseDown As Integer
    Private _LengthShift As Integer
    Private _Find As String
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is dimensioned; indexing it before
    ''' that throws NullReferenceException.
    ''' </summary>
    Private _IPar() As Integer
    Private _EndLineIsGreen As Boolean
    Private _IsRemark As Boolean
    Friend WithEvents SearchForm As SearchReplace
    Private LastMouseUpColumn As Integer
    Private _SpecialEndChar As String
    Private _SpecialCharForeColor As SolidBrush
    ''' <summary>
    ''' ReadOnly, so this can be set only in its declaration or in a constructor.
    ''' </summary>
    Private ReadOnly _CallPRB As PolyReportBuild
    ''' <summary>
    ''' Shadows hides any inherited member with the same name. PolyQueryEditor2 handles these.
    ''' </summary>
    Public Shadows Event SelectionChanged As SelectionChangedEventHandler
    Public Shadows Event StInfos As StInfosEventHandler
    Private ParStart As Integer
    Private ParStop As Integer
    ' Couleurs
    Private _KakiList As String
    ''' <summary>
    ''' Both DataTable fields start as Nothing, because InitializeComponent creates neither of them.
    ''' </summary>
    Private _DtAutoList As DataTable
    Private _DtSQLWordList As DataTable
    Private StartIndexList As Integer
    Private StartIndexListDecal As Integer
    ''' <summary>
    ''' A non-generic SortedList keeps its entries ordered by key and takes Object keys and values,
    ''' so reads need a cast.
    ''' </summary>
    Private _TableField As SortedList
    ' Infos
    Private Shadows Event LbSelectedChanged As LbSelectedChangedEventHandler
    Public Shadows Event ALTER As ALTEREventHandler
    ' info bulle
    Private TextTp As String
    Private TitleTP As String
    Private StartTextTP As Single
    ' Gestion Identity Off On
    Private OldSQL As String
    Private _LineHeight As Single
    Private _IsReadOnly As Boolean
#End Region

End Class
