' Declares an assembly-internal class in the Forms namespace that has no members.
Namespace Forms
Friend Class LicenseFileDialog

End Class
End Namespace
