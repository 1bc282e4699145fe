' Copies UC and O-ring features for a cavity feature, repeating the copy for each cavity of a
' footprint when the feature is one, and shows any error in a message box.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes

Partial Public Class CavityByRevolution

#Region "Declarations"

#End Region


#Region "Public Subs"
    Public Sub CopyUCAndOrings(ByVal CavIDColl As Collection, ByVal oCavity As Feature, ByVal UCcoll As Collection, ByVal OringColl As Collection, ByVal copyAllUC As Boolean, ByVal CutAndPaste As Boolean)
        Try
            Dim footprintcol As New Collection
            Dim cavData As New CavityData(swApp, oCavity, partDoc, LengthUnit)
            ' Nothing is copied unless the cavity data is prepared for reading first.
            If cavData.PrepareCavityForRead Then
                Dim cavityFeat As Feature
                'get cavity data of footprints
                If cavData.IsFootPrint Then
                    cavData.GetAllCavitiesOfFootprint(footprintcol)
                    If footprintcol.Count > 0 Then
                        For Each cavityFeat In footprintcol
                            Dim tmpCavdata As New CavityData(swApp, cavityFeat, partDoc, LengthUnit)
                            ' Each footprint cavity takes its ID from CavIDColl under the key "k-"
                            ' plus its port application name; a missing key raises an error that
                            ' ends the loop.
                            If tmpCavdata.PrepareCavityForRead Then CopyUCOringIfExistsForCavity(CStr(CavIDColl("k-" & tmpCavdata.PortApplicationName)), tmpCavdata, UCcoll, OringColl, copyAllUC, CutAndPaste)
                        Next
                    End If
                Else
                    ' A single cavity always uses the first ID in CavIDColl, whatever its key.
                    CopyUCOringIfExistsForCavity(CStr(CavIDColl.Item(1)), cavData, UCcoll, OringColl, copyAllUC, CutAndPaste)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub
#End Region


End Class
