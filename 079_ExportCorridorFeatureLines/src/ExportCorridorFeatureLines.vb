' Defines the ExportCFLS command, which opens an FRM_ExportCorridorFL form without blocking
' AutoCAD, inside a plug-in class whose load and unload hooks do nothing.
Imports System
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft
Imports System.Windows.Forms

Imports Autodesk
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices


Module ExportCorridorFeatureLines


    Public Class ExportCFL
        Implements IExtensionApplication

        ''' <summary>
        ''' Only GetCivilObject fills these fields, so they stay Nothing until it runs.
        ''' </summary>
        Dim m_doc As CivilDocument = Nothing
        Dim m_trans As Transaction = Nothing
        Dim m_Database As Database = Nothing
        Dim m_Editor As Editor = Nothing


        Public Sub Initialize() Implements IExtensionApplication.Initialize

        End Sub

        Public Sub Terminate() Implements IExtensionApplication.Terminate

        End Sub
        ''' <summary>
        ''' Reads whichever drawing is active at call time; switching drawings later leaves these
        ''' fields on the earlier one.
        ''' </summary>
        Public Sub GetCivilObject()
            Dim adoc As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
            m_Database = adoc.MdiActiveDocument.Database
            m_Editor = adoc.MdiActiveDocument.Editor
            m_doc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        End Sub

        'Modeless FRM
        <Autodesk.AutoCAD.Runtime.CommandMethod("ExportCFLS")> _
        Public Shared Sub ExportCFLS()
            Dim frm As FRM_ExportCorridorFL = New FRM_ExportCorridorFL
            ' Show returns at once, so the command ends while the form stays open beside the
            ' drawing.
            frm.Show()
        End Sub

    End Class

End Module
