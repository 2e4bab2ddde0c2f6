' Holds OleDb query state (SQL text, command, reader, counters) in one class and lists three BDA
' modes in an enum.
Option Explicit On
Option Infer Off
Module modGlobal

   Class BDA_DATA
      Public sql As String
      Public cmdRead As OleDb.OleDbCommand
      Public reader As OleDb.OleDbDataReader
      Public prodStat As Integer
      Public aktualStep As Integer
      Public i As Integer = 0
      Public Sub New()
         cmdRead = New OleDb.OleDbCommand

      End Sub
   End Class

   Public Enum BDA_MODES
      BDA_OFF = 0
      BDA_OFFICE = 1
      BDA_MACHINE = 2

      ''' <summary>
      ''' MAX equals the mode count, 3.
      ''' </summary>
      MAX
   End Enum

End Module
