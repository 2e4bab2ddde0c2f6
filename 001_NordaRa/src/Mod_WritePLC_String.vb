' Writes text as a fixed PLC string of Len+1 characters, cut to Len and padded with nulls, so at
' least one terminating zero always follows.
Imports TwinCAT.Ads
Module Mod_WritePLC_String

    Public Sub WritePLCString(ByVal binWrite As AdsBinaryWriter, ByVal Text As String, ByVal Len As Short)
        If Text Is Nothing Then Text = ""
        If Text.Length > Len Then Text = Text.Substring(0, Len)
        For i = Text.Length To Len
            Text &= Chr(0)
        Next
        binWrite.WritePlcString(Text, Len + 1)
    End Sub

End Module
