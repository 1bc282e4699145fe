Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports VESTVirtualFeature975

Namespace VESTORingGroove975

    ''' <summary>
    ''' O-ring grooves on a cavity, recorded as child cavities of type "OR" (circle 0 = outer
    ''' diameter and groove length, angle field = groove width; radius in Free3, dash number in
    ''' ThreadSize, counterbore flag in Free6), at the parent's centre.
    ''' </summary>
    Public Class OringGroove

        ''' <summary>
        ''' The application and document given to New are used for creation, for rebuilds and for
        ''' the CavityData that writes the virtual groove's machining steps.
        ''' </summary>
        Private swApp As SldWorks
        Private swModel As ModelDoc2
        ''' <summary>
        ''' This unit is handed to CavityData in virtual mode, so the machining values are read and
        ''' written in it.
        ''' </summary>
        Private mUnit As swLengthUnit_e

        ''' <summary>
        ''' Create reads this flag at call time. When it is set, the groove's Free2 is "BUILTIN";
        ''' otherwise Free2 is "".
        ''' </summary>
        Public Property bIsBuiltInOR As Boolean

        ''' <summary>
        ''' The application and document arrive late-bound as Object and are assigned to typed
        ''' fields. The unit defaults to millimetres.
        ''' </summary>
        Public Sub New(ByVal app As Object, ByVal doc As Object, Optional ByVal unit As swLengthUnit_e = swLengthUnit_e.swMM)
            swApp = app : swModel = doc : mUnit = unit
        End Sub

        Private Function Create(ByVal parent As CavityData, ByVal radius As Object, ByVal outerDia As Object, ByVal width As Object, ByVal length As Object,
                                ByVal dash As Object, ByVal counterBore As Object, ByVal compID As String, ByVal machiningID As String, ByVal isVirtual As Boolean) As Feature
            ' Nothing is created unless the parent reads as a cavity. Both public creators then
            ' report Nothing or False.
            If parent Is Nothing OrElse Not parent.PrepareCavityForRead Then Return Nothing
            ' An empty compID falls back on the parent's ComponentID. The same value also names
            ' the new feature, as comp & "-OR".
            Dim comp As String = If(String.IsNullOrEmpty(compID), parent.ComponentID, compID)
            ' A machining ID of "?" is passed on as "", and the groove takes the parent's port 1
            ' net name.
            Dim s = ChildStructure(parent, "OR", comp, outerDia, length, width, 0, If(machiningID = "?", "", machiningID), parent.GetPortNetName(1))
            ' The radius is formatted with the invariant culture, so its decimal separator is "."
            ' on any locale. The dash number uses the current culture instead.
            s.Free3 = Convert.ToString(radius, Globalization.CultureInfo.InvariantCulture)
            s.ThreadSize = Convert.ToString(dash)
            ' A counterBore of Nothing counts as False. A value CBool cannot convert, such as
            ' "abc", throws InvalidCastException.
            s.Free6 = If(CBool(If(counterBore, False)), "1", "0")
            s.Free2 = If(bIsBuiltInOR, "BUILTIN", "")
            Dim f As Face2 = Nothing
            ' f starts as Nothing and is handed to ParentFacePoint together with the point it
            ' returns; the face and the point both go to CreateRecordedCavity.
            Dim pt As MathPoint = ParentFacePoint(parent, swApp, f)
            Return CreateRecordedCavity(swApp, swModel, f, pt, s, comp & "-OR", isVirtual)
        End Function

        Public Sub CreateOringGroove(ByVal parent As CavityData, ByVal radius As Object, ByVal outerDia As Object, ByVal width As Object, ByVal length As Object,
                                     ByVal dash As Object, ByVal counterBore As Object, ByVal cavityDia As Double, ByVal compID As String,
                                     ByRef created As Feature, Optional ByVal separateID As Boolean = False, Optional ByVal machiningID As String = "",
                                     Optional ByVal unused As Object = Nothing, Optional ByVal rebuild As Boolean = True)
            created = Create(parent, radius, outerDia, width, length, dash, counterBore, compID, machiningID, False)
            ' The rebuild runs whenever it is asked for and a document is set, even when creation
            ' gave Nothing.
            If rebuild AndAlso swModel IsNot Nothing Then swModel.EditRebuild3()
        End Sub

        ''' <summary>The virtual-mode groove; machining data (tool, dia, depth...) from props.</summary>
        Public Function CreateOringVirtualGroove(ByVal parent As CavityData, ByVal radius As Object, ByVal outerDia As Object, ByVal width As Object, ByVal length As Object,
                                                 ByVal dash As Object, ByVal counterBore As Object, ByVal cavityDia As Double, ByVal compID As String,
                                                 ByRef created As Feature, ByVal props As String(), Optional ByVal separateID As Boolean = False,
                                                 Optional ByVal machiningID As String = "", Optional ByVal unused As Object = Nothing,
                                                 Optional ByVal rebuild As Boolean = True) As Boolean
            ' The same structure is recorded as in the normal path; only the virtual flag differs.
            created = Create(parent, radius, outerDia, width, length, dash, counterBore, compID, machiningID, True)
            If created IsNot Nothing AndAlso props IsNot Nothing Then
                Dim d As New CavityData(swApp, created, swModel, mUnit)
                ' props is read in groups of four (operation, tool, diameter, depth), one group
                ' per step, for at most steps 1 and 2. A length of 8 fills both steps, a length of
                ' 6 fills only step 1, and fewer than 4 entries fill none.
                For i As Integer = 0 To Math.Min(props.Length \ 4, 2) - 1
                    d.SetMachineOperation(CShort(i + 1), props(4 * i))
                    d.SetMachineTool(CShort(i + 1), props(4 * i + 1))
                    d.SetMachineDia(CShort(i + 1), props(4 * i + 2))
                    d.SetMachineDepth(CShort(i + 1), props(4 * i + 3))
                Next
                ' Update(False) writes the steps into the new feature's attribute without a
                ' rebuild.
                d.Update(False)
            End If
            ' The result is True exactly when a feature was created, whether or not any props were
            ' applied.
            Return created IsNot Nothing
        End Function

    End Class

End Namespace
