Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports VESTVirtualFeature975

Namespace VESTCreateSlot975

    ''' <summary>Helpers of slot creation: the parent cavity of a slot or undercut.</summary>
    Public Module clsCreateSlot
        Public Function ParentData(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal parent As Object) As CavityData
            If TypeOf parent Is CavityData Then Return parent
            Return New CavityData(app, parent, doc)
        End Function
    End Module

    ''' <summary>
    ''' Slots and undercuts added to a cavity in the part. Each is recorded as a child cavity of
    ''' the parent (CVirtualFeature.CreateRecordedCavity with IsVirtual "0"): type SLOT / UC, circle
    ''' 0 = diameter and depth, its angle field = width / height, AngleAlpha = rotation, Free1 =
    ''' parent CavityID; values in internal units (metres) as the callers pass them.
    ''' </summary>
    Public Class Slots

        Private swApp As SldWorks
        Private swModel As ModelDoc2

        Public Sub New(ByVal app As Object, ByVal doc As Object, Optional ByVal accessCode As Object = Nothing)
            swApp = app : swModel = doc
        End Sub

        ''' <summary>A slot (width x depth x dia, turned by alpha) on the parent cavity; at
        ''' centre when given, else at the parent's centre. The new feature is returned in created.</summary>
        Public Sub DrawSlotFeature(ByVal parent As Object, ByVal compID As String, ByVal width As Double, ByVal depth As Double, ByVal dia As Double,
                                   ByVal alpha As Object, ByVal net As Object, ByVal cavityID As String, ByVal machiningID As Object,
                                   ByRef created As Feature, Optional ByVal unused As Object = Nothing, Optional ByVal centre As MathPoint = Nothing)
            Dim p As CavityData = ParentData(swApp, swModel, parent)
            Dim s = ChildStructure(p, "SLOT", compID, dia, depth, width, alpha, machiningID, net)
            If Not String.IsNullOrEmpty(cavityID) Then s.CavityID = cavityID
            Dim f As Face2 = Nothing
            Dim pt As MathPoint = ParentFacePoint(p, swApp, f)
            If centre IsNot Nothing Then pt = centre
            created = CreateRecordedCavity(swApp, swModel, f, pt, s, compID & "-SLOT", False)
        End Sub

        ''' <summary>An undercut (diameter, height, depth, offset, rotation) on the parent cavity.</summary>
        Public Sub DrawUndercutFeature(ByVal parent As Object, ByVal compID As String, ByVal dia As Double, ByVal height As Double, ByVal depth As Double,
                                       ByVal offset As Object, ByVal rotation As Object, ByVal net As Object, ByVal cavityID As String,
                                       ByVal machiningID As Object, ByVal flag As Boolean, ByRef created As Feature,
                                       Optional ByVal builtIn As Object = False, Optional ByVal rebuild As Boolean = True)
            Dim p As CavityData = ParentData(swApp, swModel, parent)
            Dim s = ChildStructure(p, "UC", compID, dia, depth, height, rotation, machiningID, net)
            If Not String.IsNullOrEmpty(cavityID) Then s.CavityID = cavityID
            s.OffsetDistance = Convert.ToString(offset, Globalization.CultureInfo.InvariantCulture)
            Try
                s.IsBuiltInUC = CBool(builtIn)
            Catch ex As Exception
            End Try
            Dim f As Face2 = Nothing
            Dim pt As MathPoint = ParentFacePoint(p, swApp, f)
            created = CreateRecordedCavity(swApp, swModel, f, pt, s, compID & "-UC", False)
            If rebuild AndAlso swModel IsNot Nothing Then swModel.EditRebuild3()
        End Sub

    End Class

End Namespace
