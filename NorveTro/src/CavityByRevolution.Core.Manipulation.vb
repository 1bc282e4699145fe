' Three insertion entry points validate the active part document and the currently selected
' cavity, then hand off to routines that build the orifice plug or offset hole geometry. They
' share state with the rest of the class: partDoc, swApp, resManager, selectedCavityData and
' selectedFeature. selectedCavityData must be set before any of them is called, because each reads
' its AngleAlpha and AngleBeta text. Those angles are parsed and written back through the ByRef
' angle parameters, so whatever the caller passed in is overwritten. Both orifice plug paths clear
' the selection after success, while the offset hole path leaves it in place.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTCavityStructure975
Imports VESTManifold975
Imports VESTAssyEnvelope975
Imports VESTCavityGraphics975
Imports VESTMDTools.Graphic
Imports VESTCavityBrowser975
Imports VESTLockCheck975

Imports WIN = System.Windows
Imports WMEDIA = System.Windows.Media
Imports WSHAPE = System.Windows.Shapes
Imports VESTVirtualFeature975
Imports SysaVo
Imports VESTEmbossText975
Imports VESTORingGroove975
Imports VestMDToolsSettings975
Imports VESTDRC975
Imports VestColorCavity975

Imports WForms = System.Windows.Forms
Partial Public Class CavityByRevolution

#Region "Public Functions"
    'Orifice Plug
    Friend Function InsertOrificePlugOnCavity(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, ByRef orificePlugCavity As VESTManifold975.Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0) As Boolean
        ' A missing document or a non-part document is rejected, and partDoc is set to Nothing in
        ' both cases.
        If partDoc Is Nothing OrElse Not CBool(partDoc.GetType = swDocumentTypes_e.swDocPART) Then
            partDoc = Nothing
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Information, "MDTools")
            Return False
        Else
            ' The duplicate component ID check runs only when the merge cavities option is
            ' unchecked.
            If oOrificePlugFormObj.optMergeCavities.CheckState = WForms.CheckState.Unchecked Then
                'ID check
                If CheckDuplicateCompID(swApp, Trim(oOrificePlugFormObj.txtComponentID.Text)) = True Then
                    MsgBox(resManager.GetString("CavityIdAlreadyExists") & _
                        resManager.GetString("PleaseEnterADifferentCavityId"), MsgBoxStyle.Information, "MDTools")
                    Return False
                End If
            End If

            ' BH and LP cavities are refused outright. Because Or does not short-circuit, both
            ' comparisons are always evaluated.
            If UCaseN(selectedCavityData.CavityType) = "BH" Or UCaseN(selectedCavityData.CavityType) = "LP" Then
                MsgBox(resManager.GetString("CannotInsertAOrificePlugInThisTypeOfCavity"), MsgBoxStyle.Information, "MDTools")
                Return False
            End If

            ' A DH cavity that is not a footprint needs the user's confirmation. Answering No
            ' returns True, so the caller sees success even though nothing was created and the
            ' selection is not cleared.
            If UCaseN(selectedCavityData.CavityType) = "DH" And selectedCavityData.IsFootPrint = False Then
                Dim sTempMessage As String
                sTempMessage = resManager.GetString("InsertingOrificePlugInADrillHoleContinue") & vbCrLf & vbCrLf & _
                    resManager.GetString("DoYouWantToContinue")
                If MsgBox(sTempMessage, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.No Then
                    Return True
                End If
            End If

            ' A blank angle becomes 0, and any other value goes through CDbl. For example, " 15 "
            ' gives 15.0, while non-numeric text throws instead of returning False.
            If (Not Trim(selectedCavityData.AngleAlpha) = "") Then
                dAngleAlpha = CDbl(Trim(selectedCavityData.AngleAlpha))
            Else
                dAngleAlpha = 0
            End If
            If (Not Trim(selectedCavityData.AngleBeta) = "") Then
                dAngleBeta = CDbl(Trim(selectedCavityData.AngleBeta))
            Else
                dAngleBeta = 0
            End If
            ' The selection is cleared only on success, so the next insert needs a fresh
            ' selection. On failure the same cavity stays selected for a retry.
            If (CreatePlaneOrificePlugOnCavity(oOrificePlugFormObj, orificePlugCavity, dAngleBeta, dAngleAlpha) = True) Then
                selectedCavityData = Nothing
                selectedFeature = Nothing
                Return True
            Else

                Return False
            End If
        End If
    End Function


    ''' <summary>
    ''' Unlike InsertOrificePlugOnCavity, this version performs no document, ID or cavity type
    ''' checks. It relies on the caller to have done them, and passes the optional emboss text
    ''' straight through to the geometry routine.
    ''' </summary>
    Friend Function InsertOrificePlugOnCavityHI(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, ByRef orificePlugCavity As VESTManifold975.Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByRef oEmbossText As VESTManifold975.EmbossText = Nothing) As Boolean

        'if angle alpha and beta are blank then make them 0
        If (Not Trim(selectedCavityData.AngleAlpha) = "") Then
            dAngleAlpha = CDbl(Trim(selectedCavityData.AngleAlpha))
        Else
            dAngleAlpha = 0
        End If
        If (Not Trim(selectedCavityData.AngleBeta) = "") Then
            dAngleBeta = CDbl(Trim(selectedCavityData.AngleBeta))
        Else
            dAngleBeta = 0
        End If

        If (CreatePlaneOrificePlugOnCavityHI(oOrificePlugFormObj, orificePlugCavity, dAngleBeta, dAngleAlpha, oEmbossText) = True) Then
            selectedCavityData = Nothing
            selectedFeature = Nothing
            Return True
        Else

            Return False
        End If
    End Function

    Friend Function InsertOffsetHole(ByRef oOffsetHoleFormObj As FInsertOffsetHole, ByRef offsetHoleCavity As VESTManifold975.Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByRef oface As Face2 = Nothing, Optional ByRef oInsertionPoint As MathPoint = Nothing) As Boolean

        If partDoc Is Nothing Then
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Information, "MDTools")
            Return (False)
        End If
        ' Unlike the missing-document case above, a non-part document is rejected here with no
        ' message.
        If (Not CBool(partDoc.GetType = swDocumentTypes_e.swDocPART)) Then

            Return (False)

        End If

        'ID check
        If CheckDuplicateCompID(swApp, Trim(oOffsetHoleFormObj.txtComponentID.Text)) = True Then
            MsgBox(resManager.GetString("CavityIdAlreadyExists") & _
                resManager.GetString("EnterADifferentCavityId"), MsgBoxStyle.Information, "MDTools")
            ' There is no merge option on this path, so the ID check always runs.
            Return (False)
        End If


        'if angle alpha and beta are blank then make them 0
        If (Not Trim(selectedCavityData.AngleAlpha) = "") Then
            dAngleAlpha = CDbl(Trim(selectedCavityData.AngleAlpha))
        Else
            dAngleAlpha = 0
        End If
        If (Not Trim(selectedCavityData.AngleBeta) = "") Then
            dAngleBeta = CDbl(Trim(selectedCavityData.AngleBeta))
        Else
            dAngleBeta = 0
        End If


        ' The face and insertion point are passed through unchanged. selectedCavityData and
        ' selectedFeature are not cleared, whatever the result.
        If (CreatePlaneOffsetHole(oOffsetHoleFormObj, offsetHoleCavity, dAngleBeta, dAngleAlpha, oface, oInsertionPoint) = True) Then

            Return (True)
        Else

            Return (False)
        End If

    End Function

#End Region

End Class
