Module ComObjects
    ' Releases a COM reference. Objects that are not COM objects (the host stand-ins run with no COM) hold none.
    Public Function ReleaseComObject(o As Object) As Integer
        If o Is Nothing OrElse Not Runtime.InteropServices.Marshal.IsComObject(o) Then Return 0
        Return Runtime.InteropServices.Marshal.ReleaseComObject(o)
    End Function
End Module
