Option Strict Off
Option Explicit On

Imports VESTReadCavityData975.Extensions.classes

''' <summary>
''' The interface objects shared by the cavity engine and the forms: CavityByRevolution's
''' constructor (and frmInsertCavity's) sets them for the part being worked on.
''' </summary>
Module mdlInterface
    Public utility As Utility
    Public layoutVariables As LayoutVariables

    ''' <summary>
    ''' The engine's unit conversions, called without a qualifier in CavityByRevolution: a value in the
    ''' part's length unit to metres and back, through the shared utility object.
    ''' </summary>
    Public Function ChangeValueInInternalUnit(ByVal Value As Object, ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As Double
        Return utility.ChangeValueInInternalUnit(Value, LengthUnit)
    End Function

    Public Function GetValueFromInternalUnit(ByVal Value As Object, ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As Double
        Return utility.GetValueFromInternalUnit(Value, LengthUnit)
    End Function
End Module
