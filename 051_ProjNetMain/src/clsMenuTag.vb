''' <summary>
''' Plain data holder pairing a menu identifier with an icon name and icon size; callers set and
''' read the public fields directly.
''' </summary>
Friend Class clsMenuTag
    ''' <summary>
    ''' Stays None (0) until assigned, as nothing here sets it.
    ''' </summary>
    Public menuId As SystemMenuID
    Public ImageBaseID As projStyleIcons.StyleIcons.DefIconNames
    Public ImageIconSize As Integer

    Public Enum SystemMenuID
        ''' <summary>
        ''' Other members run 10 through 35 without gaps.
        ''' </summary>
        None = 0
        System = 10
        PLCError = 11
        Login = 12
        Resource = 13
        Logdatei = 14
        Language = 15
        EditGridResource = 16
        EditFormResource = 17
        EditPlcComm = 18
        About = 19
        ProjectSettings = 20
        UserList = 21
        Watch = 22
        Print = 23
        EditGridOnOff = 24
        EditVisible = 25
        ShutDown = 26
        PLCHand = 27
        ScanTpy = 28
        StartUp = 29
        MoveColumnOnOff = 30
        PrintGrid1 = 31
        PrintGrid2 = 32
        PrintForm = 33
        EditTooltipsOnOff = 34
        Favorites = 35
    End Enum
End Class
