''' <summary>
''' Password handling of the SYRINEX part. Mod_Main keeps one instance (Passworthandling); nothing
''' in the part calls a member of it.
''' </summary>
Public Class CLS_PasswortHandling
End Class
