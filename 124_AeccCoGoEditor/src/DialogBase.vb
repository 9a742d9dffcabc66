' Designer-generated half of a Windows Forms dialog that declares its grid columns, toolbar
' buttons, menu items and separators, plus the fields the rest of the class shares. Dispose
' releases the designer's component container and then always hands off to the base form's
' Dispose. The Shared fields hold one value for the whole type, not one per dialog.
Imports System.Windows.Forms
Imports AeccCoGoEditor.Utility
Imports System.text
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AECC.Gui
Imports Autodesk.AECC.Interop.AeccXLand
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DialogBase
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Form still release its window handle and controls even if
        ' disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True), not
            ' during finalization; the Nothing check covers a form with no container components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to these fields, and assigning a new
    ''' object to a field moves its handlers to that object.
    ''' </summary>
    Friend WithEvents PickLocation As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents HelpButtonX As System.Windows.Forms.Button
    Friend WithEvents ZoomInDrawingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents UpdatePolyline As System.Windows.Forms.ToolStripButton
    Friend WithEvents ScaleCheckBox As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Direction1Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PickDir1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Direction2Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PickDir2 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodeColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents AngleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DistanceColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RadiusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeltaColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescriptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HoldColumn As System.Windows.Forms.DataGridViewCheckBoxColumn

    Private g_txtTrvFilename As String

    Private g_bClearing As Boolean

    ''' <summary>
    ''' These form references are not part of the components container, so the Dispose above does
    ''' not release them.
    ''' </summary>
    Private g_reportForm As TraverseReports
    Private g_settingsForm As SettingsForm

    ''' <summary>
    ''' Public, so code outside the class can read or replace this instance's traverse directly.
    ''' </summary>
    Public g_Traverse As Traverse

    ''' <summary>
    ''' Shared, so a value set through one dialog is seen by every other instance and by code with
    ''' no instance at all.
    ''' </summary>
    Public Shared g_sCoordFormat As String
    Public Shared g_sDistFormat As String

    Public Shared g_iDirection As Integer
    Public Shared g_iAngle As Integer

End Class
