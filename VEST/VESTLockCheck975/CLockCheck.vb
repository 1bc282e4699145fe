Namespace VESTLockCheck975

    ''' <summary>
    ''' The licence check guarding the commands. No licence exists in this build: every check
    ''' is refused, the refusal is shown in a message box under the title given, and the result
    ''' is False. No access type, key, setting or date makes it pass.
    ''' </summary>
    Public Class CLockCheck

        ''' <summary>What the caller asks to be allowed.</summary>
        Public Enum AccessType
            CavityLimit = 1
            CheckModeliSLessThanAllowedCavitiesCount = 2
        End Enum

        Private Const RefusalMessage As String = "No valid licence was found for this command." & vbCrLf &
                                                 "The command cannot be run."

        ''' <summary>Always refuses: shows the refusal and returns False.</summary>
        Public Function CheckAccess(ByVal access As AccessType, ByVal title As String, ByVal swApp As Object) As Boolean
            MessageBox.Show(RefusalMessage, If(String.IsNullOrEmpty(title), "Licence", title), MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Function
    End Class

End Namespace
