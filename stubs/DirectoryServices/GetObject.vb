' Stands in for Visual Basic's GetObject(path) on Windows, which binds ADSI objects by their
' ADsPath. Declared in the global namespace, it comes before Interaction.GetObject for the
' program's calls, and answers them from the domain stand-in's store.
Public Module AdsGetObject
    Public Function GetObject(ByVal PathName As String) As Object
        Return AdsObject.Bind(PathName)
    End Function
End Module
