Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO.Compression
Imports System.Xml
Imports SQP.ZFunction

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PolyReportBuild
	Inherits UserControl
	''' <summary>
	''' Designer container whose components are released in Dispose.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
	Friend WithEvents TS_Drawing As ToolStripMenuItem

#Region ""
	Private ReadOnly _Prd As PolyReportDesign
	Private _XmlAction As XmlElement
	''' <summary>
	''' Short tops out at 32767. With Visual Basic's default overflow checking, incrementing past
	''' that raises OverflowException instead of wrapping around.
	''' </summary>
	Private _ActionNumber As Short

#End Region

#Region "Property"
	Public CallPol As Polymorphe

#Enable Warning BC42105 ' ByRef argument will not be copied back to the caller
	''' <summary>
	''' Ensemble des valeurs pour une instance d'impression
	''' </summary>
	Public _DrParam As DataRow
	''' <summary>
	''' Ensemble des valeurs de l'utilisateur
	''' </summary>
	Public _PrintUserParams As String
	''' <summary>
	''' Nombre de copies par défaut
	''' </summary>
	Public _NBCopy As Integer
#Enable Warning BC42105 ' ByRef argument will not be copied back to the caller
	''' <summary>
	''' Assembler les copies lors de l'impression
	''' </summary>
	Public _AssCopy As Boolean

	''' <summary>
	''' Barre de défilement horizontale
	''' </summary>

	''' <summary>
	''' Filtre
	''' </summary>
	Friend _Filter As String

	''' <summary>
	''' Liste des sections qui ont une action définit lors d'une modification de masse enregistrais
	''' </summary>
	Private _XmlAfterMassModification As String
	#End Region

	#Region ""
	Private _Zoom As Decimal
	Private _Zoom2 As Decimal
	Private _ZoomSave As Decimal

	Private _y As Decimal
	Private MulitColumnStartY As Decimal

	Private _Ecx As Integer
	Private _Ecy As Integer
	Private RDDrop As Rectangle		 'Position du drag&drop
	Private YDoubleClick As Integer
	Private _DoubleClicAction As Boolean          'Double-clic

	Private _Redim As Boolean
	Private _RedimLastFooterPage As Boolean
	Private _RedimSectionElt As XmlElement
	Private _RedimSectionDeport As Short

	''' <summary>
	''' ReadOnly fixes only the list reference. Its items can still change.
	''' </summary>
	Private ReadOnly Lb As PolyList
	Private _StartIndexLB As Short

	Friend MgLeft As Decimal
	Friend MgTop As Decimal
	Friend MgRight As Decimal
	Friend MgBottom As Decimal
	''' <summary>
	''' Hauteur du pied de page
	''' </summary>
	Friend HeightPgFooter As Decimal
	''' <summary>
	''' Hauteur de l'entête de page
	''' </summary>
	Friend HeightPgHeader As Decimal
	''' <summary>
	''' Hauteur disponible entre l'entête de page et son pied
	''' </summary>
	Friend HDispo As Decimal
	''' <summary>
	''' Largeur disponible entre les marges de gauche et de droite
	''' </summary>
	Friend WDispo As Decimal

	Private PreviousCR As List(Of DataRow)
	Private NextCR As List(Of DataRow)
	Private ColumnRedimDr As DataRow
	Private ColumnRedimTable As DataRow
	Private OWidth As Decimal
	Private OHeight As Decimal
	''' <summary>
	''' Keys are XmlElement references. XmlNode does not override Equals, so two elements with
	''' identical markup are separate keys, and a lookup only hits with the very node instance that
	''' was stored.
	''' </summary>
	Private ListImg As Dictionary(Of XmlElement, Bitmap)
	Private SectionDragDrop As XmlElement
	''' <summary>
	''' Enregistrement permettant de créer l'édition
	''' </summary>
	Public PrMain As PolyReport
	Private CurrentPage As Integer
	Private PageNumber As Integer
	Private TotalPageCount As Integer


	Private ReadOnly _STFormatSection As StringFormat
	Private ReadOnly _STFormatCell As StringFormat


#End Region

#Region "Event"

	''' <summary>
	''' RaiseEvent with no subscriber does nothing, so the control runs without any handler
	''' attached.
	''' </summary>
	Public Event ObjectSelection As ObjectSelectionEventHandler

	''' <summary>
	''' Evènement de sauvegarde de la console sur demande de l'interface
	''' </summary>
	Public Event DoSaveEvent As DoSaveEventEventHandler
	''' <summary>
	''' Evènement pour l'ouverture du sous rapport actif 
	''' </summary>
	Public Event OpenSubReport As OpenSubReportEventHandler
#End Region

#Region "Variable"

	Private StartPoint As Point
	Private StartMenu As Point
	Public WaitInsertObject As String
	Friend Pinceau As XmlElement

	Private SaveHDispo As Decimal
	''' <summary>
	''' Derniere position de la marge basse à ne pas dépasser
	''' </summary>
	Private LimitHDispo As Decimal


	''' <summary>
	''' Laisser de la place pour que tous les accords soient dans la même page
	''' </summary>
	Private EmptyAccodances As Boolean

	''' <summary>
	''' Nom des champs de saut de ligne 
	''' </summary>
	Private LNettoyage As String   'Supprime le res de la ligne de l'accord précédent ; sorte de retour à lignes automatique 

	''' <summary>
	''' Faire l'analyse des sauts de ligne
	''' <para>Si la propriété ne permet pas le saut de ligne, permet tout de même l'analyse sur une page complète</para>
	''' </summary>
	Private ReadOnly AnalyseOnCompletePage As Boolean

	Private BaseValueDouble As Object
#End Region

#Region "Propriété"
	Private _StopTrace As Boolean
	Private GlobalRotation As Short
	Private Hardx As Decimal
	Private Hardy As Decimal

	Private _StopRedraw As Boolean

	''' <summary>
	''' Contient la description de la structure XML du document
	''' </summary>
	Public DtStructure As DataTable

	Private _DoSave As Boolean
	Private _Id As String
	Private _SR_Elt As XmlElement
#End Region

	''' <summary>
	''' Tells the debugger to step over this method by default.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

End Class
