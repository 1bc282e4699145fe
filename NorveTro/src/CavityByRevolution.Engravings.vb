' Stamps text engravings onto a face for a cavity feature. CopyEngravings wraps the feature in
' cavity data and, for a footprint, expands it into its member cavities. It then passes each
' prepared cavity to InsertEngraving. InsertEngraving picks the stamps whose attached ID matches
' the cavity, offsets the cavity center by side-dependent amounts and creates the text. Graphics
' updates on the model view are switched off before each stamp is created.
Imports System.Math

Imports VESTDRC975.CommonFunctions
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices

Partial Public Class CavityByRevolution

    Public Sub CopyEngravings(oCavity As Feature, oface As Face2, EngravingColl As Collection)
        Try
            Dim FeatColl As New Collection
            Dim subCavity As VESTReadCavityData975.Extensions.classes.CavityData
            Dim tmpCavityData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
            ' If the cavity fails to prepare, nothing is stamped and no message is shown.
            If tmpCavityData.PrepareCavityForRead Then
                If tmpCavityData.IsFootPrint Then
                    ' A footprint is not stamped itself. Its member cavities are collected and
                    ' each one is stamped on its own, and any member that fails to prepare is
                    ' skipped.
                    tmpCavityData.GetAllCavitiesOfFootprint(FeatColl)
                    If FeatColl.Count > 0 Then
                        For Each oneFeature As Feature In FeatColl
                            subCavity = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oneFeature, partDoc, LengthUnit)
                            If subCavity.PrepareCavityForRead Then
                                InsertEngraving(EngravingColl, oface, subCavity)
                            End If
                        Next
                    End If
                Else
                    InsertEngraving(EngravingColl, oface, tmpCavityData)
                End If
            End If
        Catch ex As Exception
            ' Errors from either path, including those raised inside InsertEngraving, surface only
            ' as this message box.
            MsgBox(ex.Message, vbCritical, "MDTools")
        End Try
    End Sub
    
    Public Sub InsertEngraving(EngravingColl As Collection, oface As Face2, oCavity As VESTReadCavityData975.Extensions.classes.CavityData)

        For Each stamp As stampinfo In EngravingColl
            ' The match ignores case. Only the stamp ID is trimmed, so surrounding spaces on the
            ' cavity ID stop a match. Every matching stamp produces its own engraving.
            If stamp.AttachedCavityID.Trim.ToUpperInvariant = oCavity.CavityID.ToUpperInvariant Then
                ' Suppress Display graphics
                oModelView.EnableGraphicsUpdate = False
                Dim TextStamp As New VESTEmbossText975.Stamping(swApp, partDoc, partDoc, LengthUnit)
                Dim oTextPos As MathPoint
                ' Sun cavities use a center point obtained on a face through the math utility,
                ' while other cavities use their center in model coordinates.
                If Not oCavity.IsSunCavity Then
                    oCavity.CavityCenterModelCord(oTextPos)
                Else
                    oTextPos = oCavity.getCavityCenterPointOnFace(swApp.GetMathUtility)
                End If

                Dim IXR As Double = 0
                Dim IYR As Double = 0
                Dim Spotfacediameter As Double = 0

                ' The face side decides which stamp offsets shift X, Y or Z. On B and F they shift
                ' X and Y, on A and C they shift X and Z, and on D and E they shift Y and Z. E
                ' negates the X offset into Z, so DiffInXCor 5 and DiffInYcor 2 give (0, 2, -5).
                ' Any other side leaves the center unshifted.
                Dim DecideSide As String = DecideActualFaceSide(oface)
                Select Case DecideSide
                    Case "B"
                        IXR = stamp.DiffInXCor
                        IYR = stamp.DiffInYcor
                    Case "C"
                        Spotfacediameter = stamp.DiffInYcor
                        IXR = stamp.DiffInXCor
                    Case "D"
                        IYR = stamp.DiffInYcor
                        Spotfacediameter = stamp.DiffInXCor
                    Case "E"
                        IYR = stamp.DiffInYcor
                        Spotfacediameter = -stamp.DiffInXCor
                    Case "F"
                        IXR = stamp.DiffInXCor
                        IYR = stamp.DiffInYcor
                    Case "A"
                        Spotfacediameter = stamp.DiffInYcor
                        IXR = stamp.DiffInXCor
                End Select
                Dim coords(2) As Double
                coords(0) = oTextPos.ArrayData(0) + IXR
                coords(1) = oTextPos.ArrayData(1) + IYR
                coords(2) = oTextPos.ArrayData(2) + Spotfacediameter
                Dim InsPnt As MathPoint
                InsPnt = swMathUtil.CreatePoint(coords)
                ' A positive depth of cut clears this flag before it is passed to
                ' CreateStampingText, while zero or a negative depth keeps it true.
                Dim TestND As Boolean = True
                If stamp.DepthOfCut > 0.0 Then
                    TestND = False
                End If
                TextStamp.StampingTextSize = stamp.TextHeight
                ' An empty font name falls back to Arial.
                TextStamp.StampingTextFontName = IIf(stamp.TextFont <> String.Empty, stamp.TextFont, "Arial")
                ' Rotation is stored here as text, and the create call below also receives it
                ' rounded to an integer, so 44.6 becomes 45.
                TextStamp.TxtRotation = CDouble(stamp.TextRotation).ToString
                TextStamp.StampingTextColor = stamp.FontColor
                TextStamp.TxtHAlignment = swTextJustification_e.swTextJustificationLeft
                TextStamp.TxtVAlignment = swTextAlignmentVertical_e.swTextAlignmentMiddle
                TextStamp.txtFontBold = stamp.IsBold
                TextStamp.txtFontItalic = stamp.IsItalic
                TextStamp.txtFontUnderLine = stamp.IsUnderline
                TextStamp.txtFontStrikeThru = stamp.IsFontStrikeThru
                TextStamp.CreateStampingText(InsPnt, oface, stamp.StampName, oCavity.swFeature, CInt(CDouble(stamp.TextRotation)), False, Nothing, TestND, Nothing, stamp.DepthOfCut)
                TextStamp = Nothing
                stamp = Nothing
                InsPnt = Nothing
            End If
        Next
    End Sub

End Class
