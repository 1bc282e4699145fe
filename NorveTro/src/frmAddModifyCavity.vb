' Declares a Windows Forms dialog class that holds the controls for a cavity editor: preview
' buttons and group box, cavity identifier and type text boxes, a check box, a WPF host, and a
' data grid of port rows. Alongside the controls it keeps private SolidWorks state, namely the
' application, the part document, screen graphics, a face and a cavity object. One form instance
' and a localization resource manager are held in shared fields.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports VESTManifold975.Cavity
Imports VESTCavityStructure975
Imports VESTORingGroove975
Imports VESTCreateSlot975
Imports VESTDatabaseUtility975
Imports VESTCavityBrowser975.CavityBrowser
Imports System.Runtime.InteropServices
Imports VESTEmbossText975
Imports VESTCavityGraphics975
Imports VestAssyEnvelope975
Imports VESTMDToolsSettings975
Imports VESTColorCavity975
Imports VESTNetColor975
Imports VESTVirtualFeature975
Imports VESTReadCavityData975
Imports VESTDRC975.CaptureValidator
Imports VestLocalization
Imports VESTDRC975DAL = VESTDRC975.DerivedClassList.DAL
Imports System.Text.RegularExpressions.Regex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Releases the designer container's components only when Disposing is True, so the finalizer
    ''' path never touches managed objects. It always calls the base Form, which then releases the
    ''' window and its controls.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' The Nothing check guards the case where no designer components were ever created.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdUpdatePreview As System.Windows.Forms.Button
    Public WithEvents grpPreview As System.Windows.Forms.GroupBox
    Public WithEvents cmdPreview As System.Windows.Forms.Button
    Public WithEvents txtCavityMcID As System.Windows.Forms.TextBox
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents ChkDimFrmLS As System.Windows.Forms.CheckBox
    Friend WithEvents dataGridNetInfo As System.Windows.Forms.DataGridView
    Friend WithEvents TextOEMName As System.Windows.Forms.TextBox
    Friend WithEvents TextCavityType As System.Windows.Forms.TextBox
    Friend WithEvents lblPortAppName As System.Windows.Forms.Label
    ''' <summary>
    ''' clmConnType is the one combo box column, so only connection type cells offer a drop-down;
    ''' every other grid column is free text.
    ''' </summary>
    Friend WithEvents clmPort As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmDia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmDepth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmFlow As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmConnType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmConnCvity As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region

    Private swApp As SldWorks
    Private partDoc As ModelDoc2

    Private oScreenGraphics As Graphics
    Private feature As Object
    Private oBoltHoleFace As Face

    Private cavity As VESTManifold975.Cavity
    ''' <summary>
    ''' Holds a value of the SolidWorks swLengthUnit_e enumeration.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
    Private strCavityType As String
    Private cavityUpdated As Boolean
    Private currentTextBoxText As String
    ''' <summary>
    ''' Being Shared, this one reference is common to every frmAddModifyCavity rather than owned per
    ''' dialog.
    ''' </summary>
    Private Shared myInstance As frmAddModifyCavity
    Private maxDrillDiaStr As String
    Private dialogX As Integer
    Private dialogY As Integer
    ''' <summary>
    ''' Shared as well, so every instance of the form uses the same resource manager.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Private LocOffsetX As Integer
    Private LocOffsetY As Integer
End Class
