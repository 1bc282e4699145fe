' Replaces a requested drill diameter string with the closest matching drill from a tool library.
' PickTool loads the library only when the active document uses standard diameters and a library
' path is set. It then reads the drill list and looks for the smallest diameter gap among drills
' whose reach covers the hole depth. Any failure or missing data ends the call quietly and leaves
' strDrillDia as it was.
Option Explicit On

Imports VESTDatabaseutility975
Imports SldWorks = SolidWorks.Interop.sldworks
Imports SwConst = SolidWorks.Interop.swconst

Module mdlFromToolingDatabase
    Public FlatBottomDrill As Boolean
    ''' <summary>
    ''' strDrillDia is both the requested size and the returned one; drillDepth is compared with
    ''' each tool's second field.
    ''' </summary>
    Public Sub PickTool(swApp As SldWorks.SldWorks, _
                             lengthUnit As SwConst.swLengthUnit_e, _
                             ByRef strDrillDia As String, drillDepth As Double, Optional BiggerDiaAllowed As Boolean = False, Optional ChooseBiggerDiaOnly As Boolean = False)

        Try


            Dim Tools() As String
            Dim BestTool As String = CStr(0)
            Dim ToolDia As Double
            Dim shankDepth As Double
            Dim selectedDia As Double
            Dim library As VESTReadCavityData975.Extensions.classes.LayoutVariables
            Dim ToolLibrary As VESTDatabaseutility975.ToolLibrary
            library = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, Nothing)
            If Not library.GetUseStandardDiaInPart(swApp, swApp.ActiveDoc) Then
                Exit Sub
            End If

            Dim libPath As String = library.LibraryPath
            If libPath = "" Then
                Exit Sub
            Else
                library = Nothing

                Dim libUnit As String = ""

                ' Any unit other than millimetres opens the library in inches.
                If lengthUnit = SwConst.swLengthUnit_e.swMM Then
                    libUnit = "MM"
                Else
                    libUnit = "Inch"
                End If


                Try
                    ToolLibrary = New VESTDatabaseutility975.ToolLibrary(libPath, libUnit)
                Catch ex As Exception
                    Exit Sub
                End Try
            End If


            Dim strEntry As String

            Dim ind As Integer
            Dim diff As Double
            Dim dblEntry As Double
            Dim drillDia As Double



            ToolLibrary.GetToolsList(VESTDatabaseutility975.ToolLibrary.VestToolType.GDT_Drill, 0, 999999, Tools)

            ToolLibrary = Nothing


            If Tools Is Nothing Then Exit Sub
            drillDia = MOrificePlug.evaluateCircleDia(strDrillDia)
            BestTool = CStr(0)
            ' A negative selectedDia marks that no tool has matched yet, so the first qualifying
            ' tool is always taken.
            selectedDia = -1


            For ind = LBound(Tools) To UBound(Tools)
                ' Each entry is semicolon separated, with diameter text first and reach second; an
                ' entry without a semicolon throws and ends the call through the outer Catch.
                Dim subItem() As String = Split(Tools(ind), ";")
                strEntry = subItem(0)
                ToolDia = MOrificePlug.evaluateCircleDia(strEntry)
                shankDepth = MOrificePlug.evaluateCircleDia(subItem(1))

                If ChooseBiggerDiaOnly Then
                    If (ToolDia >= drillDia And shankDepth >= drillDepth) Then

                        diff = Math.Abs(ToolDia - drillDia)

                        ' Strict less-than keeps the earlier tool on ties. For a request of 10
                        ' with tools 8, 9.5 and 12, this branch picks 12.
                        If diff < selectedDia Or selectedDia < 0 Then
                            selectedDia = diff
                            BestTool = strEntry
                        End If
                    End If

                Else
                    ' Only tools no bigger than the request qualify unless BiggerDiaAllowed admits
                    ' any size; with 8, 9.5 and 12 against 10, both cases pick 9.5 (gap 0.5).
                    If ((ToolDia <= drillDia Or BiggerDiaAllowed) And shankDepth >= drillDepth) Then

                        diff = Math.Abs(ToolDia - drillDia)

                        If diff < selectedDia Or selectedDia < 0 Then
                            selectedDia = diff
                            BestTool = strEntry
                        End If
                    End If
                End If


            Next ind


            dblEntry = MOrificePlug.evaluateCircleDia(BestTool)
            ' The result is written back only when the chosen entry evaluates to a positive
            ' diameter.
            If dblEntry > 0 Then
                strDrillDia = BestTool
            End If



            Exit Sub
        Catch ex As Exception

        End Try
    End Sub
    
End Module
