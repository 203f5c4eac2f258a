Public Module Mod_SelfRegister
    ''' <summary>
    ''' "unregister" anywhere in args, in any case, unregisters. Anything else registers with
    ''' SetCodeBase, so COM loads the assembly from its file path.
    ''' </summary>
    Public Sub selfregister(ByVal args As String)
        Dim iRS As New Runtime.InteropServices.RegistrationServices
        Dim iRA As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        If InStr(args, "unregister", CompareMethod.Text) > 0 Then
            iRS.UnregisterAssembly(iRA)
        Else
            iRS.RegisterAssembly(iRA, System.Runtime.InteropServices.AssemblyRegistrationFlags.SetCodeBase)
            MsgBox("Registered")
        End If
    End Sub

End Module
