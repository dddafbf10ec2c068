' Holds the form's state as fields: event-bound components (a background worker, a Windows Forms
' timer and two bar buttons), eight TreeList node references, two Boolean flags, one OLE DB
' command and a list of DocumentSI items. With no initializers, the reference fields start as
' Nothing and the flags as False.
Imports System.Data
Imports System.Security.Permissions
Imports System.Threading
Imports System.Windows.Forms
Imports CalleRa.Users
Imports CalleRa.Cases
Imports CalleRa.Cases.CaseClass
Imports CalleRa.Cases.Interest.CaseInterest
Imports CalleRa.Interest
Imports CalleRa.CaseType
Imports DocumentFormat
Imports CalleRa.Files
Imports CalleRa.Journal
Imports CalleRa.EntityAtWork
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPdfViewer
Imports DevExpress.Pdf
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking
Imports CalleRa.Document
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraPrinting
Imports DevExpress.Office.Services
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraBars.Ribbon
Imports System.Runtime.InteropServices.Marshal
Imports System.Diagnostics
Imports CalleRa.SitingPhases

Namespace CalleRa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The class declares its own empty constructor, so the VB compiler adds no InitializeComponent
    ''' call to it; LoadAppSettings calls InitializeComponent when the form loads. Until that call
    ''' runs, the control fields below are Nothing.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because this field is declared WithEvents, any method in the class with a Handles clause on
    ''' it is attached when an instance is assigned to the field, and detached from the previous
    ''' instance when the field is reassigned.
    ''' </summary>
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents tmrTimer As System.Windows.Forms.Timer
    Friend WithEvents BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem10 As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' Each node field is Nothing until it is set, so code that reads one must check for Nothing
    ''' before using it.
    ''' </summary>
    Private _hearingsNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _partiesNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _pleadingsNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _documentsByDayNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _decisionsNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _proceedingsNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _activitiesNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _protocolsNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private _cancelRequested As Boolean
    Private _isRunning As Boolean
    Private _oleDbCommand As System.Data.OleDb.OleDbCommand
    ''' <summary>
    ''' With no New in the declaration the list is Nothing, so calling Add before a list is assigned
    ''' throws a NullReferenceException.
    ''' </summary>
    Private _pendingDocuments As System.Collections.Generic.List(Of CalleRa.Document.DocumentSI)
End Class

End Namespace
