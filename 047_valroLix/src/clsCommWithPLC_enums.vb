' Declares the types that the PLC class works with: the function codes writeToUnilink switches on,
' cAdsConnection describing one PLC symbol and the parts Add_Connection builds its final name
' from, and clsCommData bundling the database connection, the in-memory bar list and the flags
' that select write layout and filtering. The PostDataFunction delegate lets callers hook in after
' a PVC bar is finished or moved.
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Public Class clsCommWithPLC

    Public Enum COM_FUNCTIONNUMBER
        CASE_COMTOUNILINK = 1                   'Profil kommt bei UL an
        UL_COMFUNC_QUITBARINPUT = 100           'Profil kommt eine Rückmeldung von UL Comport zurück (hier: Quittierung / Erfassung)
        UL_COMFUNC_BARDONE = 101                'Profil sofort löschen
        UL_COMFUNC_LOADINGCHANGED = 102         'Veränderung des Lademodus
    End Enum

    Public Class cAdsConnection
        Public plcVarNameStructBase As String = ""
        Public plcVarName As String = ""
        Public msgPlcVarName As String
        Public prevStringStructVar As String
        Public resName As String = ""
        Public connectID As String = ""
        Public showMsgBox As Boolean = False
        Public connectType As Integer = 0
        Public updateHdl As Integer = Nothing
        ''' <summary>
        ''' When set, Add_Connection registers this callback instead of passing the showMsgBox flag.
        ''' </summary>
        Public updateCallBack As ProjNetMain.clsADS.UpdateCallback = Nothing
        Public bWithVB6Comm As Boolean = False
        Public specialFuncID As Integer
    End Class

    Public Class clsCommData

        Public connDatabase As OleDbConnection = Nothing
        Public ds As DataSet = Nothing
        Public dsListe As String = ""
        Public plcVarName As String = ""

        ''' <summary>
        ''' Rows sent per PLC write; shorter lists are padded with blank rows up to this count.
        ''' </summary>
        Public arraySize As Integer = 4
        Public xmlStr As String = ""
        Public xmlPath As String = ""

        Public bWithVB6Comm As Boolean = False
        Public bWriteOnlyAcknowledgedBar As Boolean
        Public iModeExtLoadingSoft As Integer
        Public bCommDataSet As Boolean = False

        Public postDataFunc As PostDataFunction

    End Class

    Public Delegate Sub PostDataFunction(losName As String, number As Long)

End Class
