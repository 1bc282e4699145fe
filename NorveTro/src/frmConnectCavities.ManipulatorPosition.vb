' Moves the form's SolidWorks manipulator to the new cavity center, either by rebuilding it or by
' shifting its origin and passing the point to the drag handler.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports VestLocalization
Imports CavityXSectionControl975.CavityHelpers975
Imports NorveTro.Cavity975.CCaviteSectionHelper975
Imports NorveTro.Cavity975.CCavity
Imports NorveTro.VTDR_AUXILLARYSYMBOLS

Partial Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Dependent Variables"
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Update manipulator to a new Center
    ''' </summary>
    Friend Sub UpdateManipulatorPosition(Optional ByVal CreateNew As Boolean = False)

        ' Copies the three coordinates of oNewCavityCenterPt so swMathUtil can build a fresh
        ' MathPoint.
        Dim dArray(2) As Double
        Dim iStatus As Boolean
        dArray(0) = oNewCavityCenterPt.ArrayData(0)
        dArray(1) = oNewCavityCenterPt.ArrayData(1)
        dArray(2) = oNewCavityCenterPt.ArrayData(2)
        Dim CavityCenterPoint As SolidWorks.Interop.sldworks.MathPoint = swMathUtil.CreatePoint(dArray)

        ' When CreateNew is set, CreateManipulator is called and the point built above goes
        ' unused.
        If CreateNew Then
            CreateManipulator()
        Else
            swManip.Origin = CavityCenterPoint
            ' UpdatePosition runs after Origin is set so the new origin takes effect.
            iStatus = swManip.UpdatePosition
            Try
                ' Any exception here is swallowed, so the move still completes.
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception

            End Try
        End If
        CavityCenterPoint = Nothing

    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        ' This Shared method sets one manager for every instance of the form.
        resManager = oResourceManager
    End Sub
#End Region
End Class
