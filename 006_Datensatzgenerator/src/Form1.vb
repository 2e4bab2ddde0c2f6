' Holds form-level state for Form1, namely one stored mouse event and the designer's component
' container.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports dxfControl
Imports System.Management
Imports System.Threading
Imports OfficeOpenXml

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared with Dim at class level, so it is private and stays Nothing until it is assigned.
    ''' </summary>
    Dim _ClickMouseEvent As MouseEventArgs

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
