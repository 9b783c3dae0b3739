' Stand-in for the installed terminal exe, which these machines lack. It does nothing; it
' exists so that frmEditor can read the product version that viewpoint.vbproj sets.
Module Program
    Sub Main()
    End Sub
End Module
