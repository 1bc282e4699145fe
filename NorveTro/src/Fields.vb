Option Strict Off
Option Explicit On

Imports VESTCavityGraphics975
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes

' Fields that the classes' code reads and sets but that no piece of the class declared; each is
' of the type the code assigns to it (see the constructors and Load handlers that fill them).

Partial Public Class CavityByRevolution
    ''' <summary>
    ''' Starts as False, the Boolean default, until the class code sets it.
    ''' </summary>
    Friend blnstatus As Boolean
    Friend tmpStructureToStoreAddedOP As CCavityStructure
End Class

Partial Public Class EditCavity
    Friend oLayoutVariables As LayoutVariables
End Class

Partial Public Class StretchStepFunctions
    ''' <summary>
    ''' Read by PopulateCavityData for the cavity type and by GetCavityPorts for the port count of
    ''' cv cavities, so it must be assigned before StretchStep runs, alongside addModifyFormObj; it
    ''' is Public, so code outside the assembly can set it.
    ''' </summary>
    Public CavityDataToStretch As CavityData
End Class

Partial Public Class frmAddDrill
    Friend oCavData As CavityData
    Friend oUtil As Utility
End Class

Partial Public Class frmAddModifyCavity
    ''' <summary>
    ''' Holds the same text as the add-in's AccessCode constant; as a Const it is fixed at compile
    ''' time and shared by every instance.
    ''' </summary>
    Private Const msgTitle As String = "MDTools"
    Friend CavityDataToEdit As CavityData
    Friend oUtility As Utility
    ''' <summary>
    ''' Created with each form instance by As New, so it is not Nothing at construction, unlike the
    ''' plain fields here, which stay Nothing until assigned.
    ''' </summary>
    Private oNetInfo As New VESTNetColor975.CNetColor
End Class

Partial Public Class frmAllignCavity
    Friend oCavDataWith As CavityData
    Friend oCoordinateSystem As CoordinateSystem
    Friend oLVar As LayoutVariables
    Friend oUtil As Utility
End Class

Partial Friend Class frmConnectCavities
    Friend oCavDataConnCavity As CavityData
    Friend oCoordSystem As CoordinateSystem
    Friend oGraphics As VESTCavityGraphics975.CreateGraphics
    Friend oLayoutVariables As LayoutVariables
    Friend oUtil As Utility
End Class

Partial Public Class frmCopyCavity
    Friend oCavData As CavityData
    Friend oLayoutVariables As LayoutVariables
    Friend oSlot As CCavityStructure
End Class

Partial Friend Class frmDisplayFPEnvelope
    Friend olayoutVariable As LayoutVariables
End Class

Partial Public Class FInsertOffsetHole
    Friend coordinateSystem As CoordinateSystem
    Friend layoutVariable As LayoutVariables
End Class

Partial Public Class FInsertOrificePlugOnCavity
    Friend layoutVariable As LayoutVariables
End Class

Partial Public Class frmInsertCavity
    Friend cavityStruct As CCavityStructure
    Friend layoutVariable As LayoutVariables
End Class

Partial Public Class frmInsetMHnew
    ''' <summary>
    ''' Also declared As New, so each form starts with its own fresh CCavityStructure rather than
    ''' Nothing, and code can set its members without assigning the object first.
    ''' </summary>
    Friend oCavityStruct As New CCavityStructure
    Friend oGraphics As VESTCavityGraphics975.CreateGraphics
    Friend oLVariable As LayoutVariables
    Friend oUtility As Utility
End Class

Partial Public Class frmLocateCavity
    Friend objLayoutVariable As LayoutVariables
End Class

Partial Public Class frmMove
    Friend oCavData As CavityData
    ''' <summary>
    ''' A second CavityData field next to oCavData; the two are independent references, and
    ''' assigning one does not change the other.
    ''' </summary>
    Friend pCavityData As CavityData
    Friend oCoordSystem As CoordinateSystem
    Friend oGraphics As VESTCavityGraphics975.CreateGraphics
    Friend oLayoutVariables As LayoutVariables
End Class

Partial Public Class frmSelectCavity
    Friend oGraphics As VESTCavityGraphics975.CreateGraphics
    Friend ParentCavitystructure As CCavityStructure
End Class

Partial Public Class frmSelectMultipleCavities
    Friend cavitydata As CavityData
    Friend layoutVariable As LayoutVariables
End Class

Partial Public Class frmSpecifyLocation
    Friend oCavityStruct As CCavityStructure
    Friend oCoordinateSystem As CoordinateSystem
    Friend oGraphics As VESTCavityGraphics975.CreateGraphics
    Friend oLayoutVariables As LayoutVariables
    Friend oUtil As Utility
End Class

Partial Public Class frmSpecifySlotLocation
    ''' <summary>
    ''' The only Public field of this class, so code outside the assembly can read or replace the
    ''' slot structure; the other fields are Friend.
    ''' </summary>
    Public oSlotStruct As CCavityStructure
    Friend ConnectingCavData As CavityData
    Friend oCavity As CavityData
    Friend oCoordinateSystem As CoordinateSystem
    Friend oGraphics As VESTCavityGraphics975.CreateGraphics
    Friend oSlotGraphics As VESTCavityGraphics975.CreateGraphics
    Friend oLayoutVariables As LayoutVariables
    Friend oUtil As Utility
End Class
