Friend Module intpcrinterfaces
    ''' <summary>
    ''' Implemented by the FILE and MAPI importers. Both shown Close methods do nothing.
    ''' </summary>
    Public Interface PCRImport

        Function Execute(localinhalerinfo As modInhalerRun.clsInhalerInfoStructure) As Boolean
        Sub Close()
    End Interface
End Module
