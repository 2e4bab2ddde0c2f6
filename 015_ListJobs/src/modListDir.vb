' Shares one frmListDir reference and two initially empty strings project-wide.
Option Strict On
Imports System.Data.SqlClient
Module modListDir
    ''' <summary>
    ''' Stays Nothing until some code assigns it.
    ''' </summary>
    Public fListDir As frmListDir
    Public sDir As String = ""
    Public dDir As String = ""

End Module
