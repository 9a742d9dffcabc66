Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property TempGraphicsPOB() As Short
            Get
                Return CType(Me("TempGraphicsPOB"),Short)
            End Get
            Set
                Me("TempGraphicsPOB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property TempGraphicsTraverse() As Short
            Get
                Return CType(Me("TempGraphicsTraverse"),Short)
            End Get
            Set
                Me("TempGraphicsTraverse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property TempGraphicsBalance() As Short
            Get
                Return CType(Me("TempGraphicsBalance"),Short)
            End Get
            Set
                Me("TempGraphicsBalance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property TempGraphicsSolution1() As Short
            Get
                Return CType(Me("TempGraphicsSolution1"),Short)
            End Get
            Set
                Me("TempGraphicsSolution1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property TempGraphicsSolution2() As Short
            Get
                Return CType(Me("TempGraphicsSolution2"),Short)
            End Get
            Set
                Me("TempGraphicsSolution2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property TempGraphicsCurrentSide() As Short
            Get
                Return CType(Me("TempGraphicsCurrentSide"),Short)
            End Get
            Set
                Me("TempGraphicsCurrentSide") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property TempGraphicsSideShots() As Short
            Get
                Return CType(Me("TempGraphicsSideShots"),Short)
            End Get
            Set
                Me("TempGraphicsSideShots") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TempGraphicsPOC() As Short
            Get
                Return CType(Me("TempGraphicsPOC"),Short)
            End Get
            Set
                Me("TempGraphicsPOC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TempGraphicsChain() As Short
            Get
                Return CType(Me("TempGraphicsChain"),Short)
            End Get
            Set
                Me("TempGraphicsChain") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property DrawChain() As Boolean
            Get
                Return CType(Me("DrawChain"),Boolean)
            End Get
            Set
                Me("DrawChain") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property DrawTraverse() As Boolean
            Get
                Return CType(Me("DrawTraverse"),Boolean)
            End Get
            Set
                Me("DrawTraverse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property DrawSideShot() As Boolean
            Get
                Return CType(Me("DrawSideShot"),Boolean)
            End Get
            Set
                Me("DrawSideShot") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ChainLayer() As String
            Get
                Return CType(Me("ChainLayer"),String)
            End Get
            Set
                Me("ChainLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TraverseLayer() As String
            Get
                Return CType(Me("TraverseLayer"),String)
            End Get
            Set
                Me("TraverseLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property SideShotLayer() As String
            Get
                Return CType(Me("SideShotLayer"),String)
            End Get
            Set
                Me("SideShotLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Traverse Report")>  _
        Public Property ReportTitle() As String
            Get
                Return CType(Me("ReportTitle"),String)
            End Get
            Set
                Me("ReportTitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Closure")>  _
        Public Property ClosureTitle() As String
            Get
                Return CType(Me("ClosureTitle"),String)
            End Get
            Set
                Me("ClosureTitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Traverse Control")>  _
        Public Property PointTitle() As String
            Get
                Return CType(Me("PointTitle"),String)
            End Get
            Set
                Me("PointTitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Input Data")>  _
        Public Property InputTitle() As String
            Get
                Return CType(Me("InputTitle"),String)
            End Get
            Set
                Me("InputTitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Traverse Data")>  _
        Public Property TraverseTitle() As String
            Get
                Return CType(Me("TraverseTitle"),String)
            End Get
            Set
                Me("TraverseTitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Traverse Adjustment")>  _
        Public Property AdjustmentTitle() As String
            Get
                Return CType(Me("AdjustmentTitle"),String)
            End Get
            Set
                Me("AdjustmentTitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1,2,3,4,5")>  _
        Public Property ReportSections() As String
            Get
                Return CType(Me("ReportSections"),String)
            End Get
            Set
                Me("ReportSections") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1,2,3,4,5,6")>  _
        Public Property closureFields() As String
            Get
                Return CType(Me("closureFields"),String)
            End Get
            Set
                Me("closureFields") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Total Traverse Length")>  _
        Public Property closureLength() As String
            Get
                Return CType(Me("closureLength"),String)
            End Get
            Set
                Me("closureLength") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Error in Closure")>  _
        Public Property closureError() As String
            Get
                Return CType(Me("closureError"),String)
            End Get
            Set
                Me("closureError") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Closure is one part in")>  _
        Public Property closurePart() As String
            Get
                Return CType(Me("closurePart"),String)
            End Get
            Set
                Me("closurePart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Error in North(Y)")>  _
        Public Property closureNorth() As String
            Get
                Return CType(Me("closureNorth"),String)
            End Get
            Set
                Me("closureNorth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Error in East(X)")>  _
        Public Property closureEast() As String
            Get
                Return CType(Me("closureEast"),String)
            End Get
            Set
                Me("closureEast") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Direction of Error")>  _
        Public Property closureDirection() As String
            Get
                Return CType(Me("closureDirection"),String)
            End Get
            Set
                Me("closureDirection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Point of Beginning")>  _
        Public Property pointPOB() As String
            Get
                Return CType(Me("pointPOB"),String)
            End Get
            Set
                Me("pointPOB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Point of Closure")>  _
        Public Property pointPOC() As String
            Get
                Return CType(Me("pointPOC"),String)
            End Get
            Set
                Me("pointPOC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Point Name")>  _
        Public Property pointName() As String
            Get
                Return CType(Me("pointName"),String)
            End Get
            Set
                Me("pointName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Northing")>  _
        Public Property pointNorthing() As String
            Get
                Return CType(Me("pointNorthing"),String)
            End Get
            Set
                Me("pointNorthing") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Easting")>  _
        Public Property pointEasting() As String
            Get
                Return CType(Me("pointEasting"),String)
            End Get
            Set
                Me("pointEasting") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Side")>  _
        Public Property inputSide() As String
            Get
                Return CType(Me("inputSide"),String)
            End Get
            Set
                Me("inputSide") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Angle/Direction")>  _
        Public Property inputAngle() As String
            Get
                Return CType(Me("inputAngle"),String)
            End Get
            Set
                Me("inputAngle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Distance")>  _
        Public Property inputDistance() As String
            Get
                Return CType(Me("inputDistance"),String)
            End Get
            Set
                Me("inputDistance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Radius")>  _
        Public Property inputRadius() As String
            Get
                Return CType(Me("inputRadius"),String)
            End Get
            Set
                Me("inputRadius") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Delta Angle")>  _
        Public Property inputDelta() As String
            Get
                Return CType(Me("inputDelta"),String)
            End Get
            Set
                Me("inputDelta") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Description")>  _
        Public Property inputDescription() As String
            Get
                Return CType(Me("inputDescription"),String)
            End Get
            Set
                Me("inputDescription") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Side")>  _
        Public Property traverseSide() As String
            Get
                Return CType(Me("traverseSide"),String)
            End Get
            Set
                Me("traverseSide") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Direction")>  _
        Public Property traverseDirection() As String
            Get
                Return CType(Me("traverseDirection"),String)
            End Get
            Set
                Me("traverseDirection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Angle")>  _
        Public Property traverseAngle() As String
            Get
                Return CType(Me("traverseAngle"),String)
            End Get
            Set
                Me("traverseAngle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Distance")>  _
        Public Property traverseDistance() As String
            Get
                Return CType(Me("traverseDistance"),String)
            End Get
            Set
                Me("traverseDistance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Northing (Y)")>  _
        Public Property traverseNorth() As String
            Get
                Return CType(Me("traverseNorth"),String)
            End Get
            Set
                Me("traverseNorth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Easting (X)")>  _
        Public Property traverseEast() As String
            Get
                Return CType(Me("traverseEast"),String)
            End Get
            Set
                Me("traverseEast") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Side")>  _
        Public Property adjustmentSide() As String
            Get
                Return CType(Me("adjustmentSide"),String)
            End Get
            Set
                Me("adjustmentSide") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Bearing")>  _
        Public Property adjustmentBearing() As String
            Get
                Return CType(Me("adjustmentBearing"),String)
            End Get
            Set
                Me("adjustmentBearing") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Distance")>  _
        Public Property adjustmentDistance() As String
            Get
                Return CType(Me("adjustmentDistance"),String)
            End Get
            Set
                Me("adjustmentDistance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Δ Y")>  _
        Public Property adjustmentDeltaY() As String
            Get
                Return CType(Me("adjustmentDeltaY"),String)
            End Get
            Set
                Me("adjustmentDeltaY") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Δ X")>  _
        Public Property adjustmentDeltaX() As String
            Get
                Return CType(Me("adjustmentDeltaX"),String)
            End Get
            Set
                Me("adjustmentDeltaX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Δ Angle")>  _
        Public Property adjustmentDeltaA() As String
            Get
                Return CType(Me("adjustmentDeltaA"),String)
            End Get
            Set
                Me("adjustmentDeltaA") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Δ Distance")>  _
        Public Property adjustmentDeltaD() As String
            Get
                Return CType(Me("adjustmentDeltaD"),String)
            End Get
            Set
                Me("adjustmentDeltaD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Northing (Y)")>  _
        Public Property adjustmentNorthing() As String
            Get
                Return CType(Me("adjustmentNorthing"),String)
            End Get
            Set
                Me("adjustmentNorthing") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("#Easting (X)")>  _
        Public Property adjustmentEasting() As String
            Get
                Return CType(Me("adjustmentEasting"),String)
            End Get
            Set
                Me("adjustmentEasting") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1,2,3,4,5,6")>  _
        Public Property inputOrder() As String
            Get
                Return CType(Me("inputOrder"),String)
            End Get
            Set
                Me("inputOrder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1,2,3,4,5,6")>  _
        Public Property traverseOrder() As String
            Get
                Return CType(Me("traverseOrder"),String)
            End Get
            Set
                Me("traverseOrder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1,2,3,4,5,6,7,8,9")>  _
        Public Property adjustmentOrder() As String
            Get
                Return CType(Me("adjustmentOrder"),String)
            End Get
            Set
                Me("adjustmentOrder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1,2,3,4,5")>  _
        Public Property pointOrder() As String
            Get
                Return CType(Me("pointOrder"),String)
            End Get
            Set
                Me("pointOrder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property iCoordAccu() As Short
            Get
                Return CType(Me("iCoordAccu"),Short)
            End Get
            Set
                Me("iCoordAccu") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property iDistAccu() As Short
            Get
                Return CType(Me("iDistAccu"),Short)
            End Get
            Set
                Me("iDistAccu") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property iDirectionAccu() As Short
            Get
                Return CType(Me("iDirectionAccu"),Short)
            End Get
            Set
                Me("iDirectionAccu") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property iAngleAccu() As Short
            Get
                Return CType(Me("iAngleAccu"),Short)
            End Get
            Set
                Me("iAngleAccu") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
