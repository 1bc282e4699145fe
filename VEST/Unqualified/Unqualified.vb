Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes

Namespace VESTReadCavityData975.Extensions.classes

    ''' <summary>A window handle (the SolidWorks main frame) as an owner for forms.</summary>
    Public Class SolidWorksWindow
        Implements System.Windows.Forms.IWin32Window

        Private ReadOnly mHandle As IntPtr

        Public Sub New(ByVal hwnd As Object)
            mHandle = New IntPtr(If(hwnd Is Nothing, 0L, CLng(hwnd)))
        End Sub

        Public ReadOnly Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return mHandle
            End Get
        End Property
    End Class

    ''' <summary>Writes the texts of a form's controls (and extra entries) to a resource file
    ''' "&lt;form text&gt;.resx" in the temporary folder, for translators.</summary>
    Public Class ResWriter
        Public Property Folder As String = IO.Path.GetTempPath()

        Public Sub SaveToResourceFile(ByVal controls As System.Windows.Forms.Control.ControlCollection, ByVal formText As String, Optional ByVal extra As Microsoft.VisualBasic.Collection = Nothing)
            Dim path As String = IO.Path.Combine(Folder, String.Join("_", formText.Split(IO.Path.GetInvalidFileNameChars())) & ".resx")
            Using w As New System.Resources.ResXResourceWriter(path)
                Dim add As Action(Of System.Windows.Forms.Control.ControlCollection) = Nothing
                add = Sub(cc)
                          For Each c As System.Windows.Forms.Control In cc
                              If c.Name <> "" AndAlso c.Text <> "" Then w.AddResource(c.Name, c.Text)
                              add(c.Controls)
                          Next
                      End Sub
                add(controls)
                If extra IsNot Nothing Then
                    Dim i As Integer = 0
                    For Each o As Object In extra
                        i += 1
                        w.AddResource("Extra" & i, Convert.ToString(o))
                    Next
                End If
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Construction holes (cross drillings) between two cavities sized by flow: the drill
    ''' diameter for a nominal velocity (1.5 m/s in mm parts, 5 ft/s in inch parts) from the
    ''' larger flow of the two ports (L/min or gpm); a cross-port drill is not larger than the
    ''' smaller port. The form itself is not in this tree: GetInstance gives the sizing object.
    ''' </summary>
    Public Class Insert_Construction_Holes

        Private Shared mRes As VestLocalization.ResManager
        Private swApp As SldWorks
        Private swModel As ModelDoc2

        Public Shared Sub SetResourceManager(ByVal res As VestLocalization.ResManager)
            mRes = res
        End Sub

        Public Shared Function GetInstance(ByVal app As SldWorks, ByVal doc As ModelDoc2) As Insert_Construction_Holes
            If app Is Nothing OrElse doc Is Nothing Then Return Nothing
            Return New Insert_Construction_Holes With {.swApp = app, .swModel = doc}
        End Function

        ''' <summary>Nothing to show: the insert form is not part of this tree; says so.</summary>
        Public Sub Show(ByVal owner As System.Windows.Forms.IWin32Window)
            Dim t As String = If(mRes Is Nothing, "Insert construction holes", mRes.GetString("InsertConstructionHoles"))
            System.Windows.Forms.MessageBox.Show(owner, t, "MDTools")
        End Sub

        Private Shared Function Flow(ByVal c As CavityData, ByVal port As Object) As Double
            If c Is Nothing OrElse Not c.PrepareCavityForRead Then Return 0
            Return c.GetPortFlow(CShort(Val(port)))
        End Function

        ''' <summary>Diameter (part unit) for the nominal velocity; flow returned in flowOut.</summary>
        Public Shared Function GetMaxOptimumDiaByNominalVelocity(ByVal c1 As CavityData, ByVal c2 As CavityData, ByVal port1 As Object, ByVal port2 As Object,
                                                                 ByVal optimise As Boolean, ByVal unit As swLengthUnit_e, ByVal opts As VESTReadCavityData975.EEOptions,
                                                                 ByRef flowOut As Double) As Double
            flowOut = Math.Max(Flow(c1, port1), Flow(c2, port2))
            If Not optimise OrElse flowOut <= 0 Then Return 0
            If unit = swLengthUnit_e.swINCHES Then
                ' gpm -> in^3/s; 5 ft/s = 60 in/s; d = sqrt(4Q/(pi v))
                Return Math.Sqrt(4 * flowOut * 231 / 60 / (Math.PI * 60))
            End If
            ' L/min -> mm^3/s; 1.5 m/s = 1500 mm/s
            Return Math.Sqrt(4 * flowOut * 1000000 / 60 / (Math.PI * 1500))
        End Function

        Public Shared Function GetMaxOptimumXPortDrillDia(ByVal c1 As CavityData, ByVal c2 As CavityData, ByVal port1 As Object, ByVal port2 As Object,
                                                          ByVal optimise As Boolean, ByVal unit As swLengthUnit_e, ByVal opts As VESTReadCavityData975.EEOptions,
                                                          ByRef flowOut As Double, Optional ByVal flag As Boolean = False) As Double
            Dim d As Double = GetMaxOptimumDiaByNominalVelocity(c1, c2, port1, port2, optimise, unit, opts, flowOut)
            Dim u As New Utility
            For Each x In {New With {.c = c1, .p = port1}, New With {.c = c2, .p = port2}}
                If x.c Is Nothing OrElse Not x.c.PrepareCavityForRead Then Continue For
                Dim pd As Double = u.EvaluateCircleDia(x.c.GetPortDiameter(CShort(Val(x.p))))
                If pd > 0 AndAlso d > pd Then d = pd
            Next
            Return d
        End Function

    End Class

End Namespace
