/*
 * Shows the OLE DB Data Link dialog to build a new connection string or edit an existing one, then
 * tests the result by opening and closing an OleDbConnection. The ProgId attribute exposes the
 * class to COM callers under that name. A string is returned as the result only after a successful
 * open; otherwise the caller's input comes back, and failures are shown in system-modal message
 * boxes.
 */
using System;
using System.Linq;
using System.Data.OleDb;
using ADODB;
using Microsoft.VisualBasic;
namespace projGetConnectionString
{
    [System.Runtime.InteropServices.ProgId("projGetConnectionString.clsGetConnectionString")]
    public class clsGetConnectionString
    {
 
 
        public clsGetConnectionString()
        {
        }

        public string getDBConnString(string connect)
        {

            // Starts as the input, so a cancelled dialog, failed open or exception returns the
            // caller's string unchanged, including null.
            string strConn = connect;

            try
            {

                MSDASC.DataLinks oDataLinks = new MSDASC.DataLinks();

                OleDbConnection cnn = new OleDbConnection();

                ADODB.Connection cnnADO = new ADODB.Connection();

                // Null or "" opens a blank dialog; any other text, even whitespace, goes to the
                // edit dialog.
                if (string.IsNullOrEmpty(connect))// = blank then create new connection

                {

                    cnnADO =  (ADODB.Connection)oDataLinks.PromptNew();

                    if(!string.IsNullOrEmpty(cnnADO.ConnectionString))
                    {
                        cnn.ConnectionString = cnnADO.ConnectionString;

                        // A failed open normally throws into the catch below, leaving strConn
                        // unchanged.
                        cnn.Open();
                            if ((cnn.State == System.Data.ConnectionState.Open))
                            {
                                strConn = cnnADO.ConnectionString;
                                cnn.Close();
                            }
                            else
                            {
                                Interaction.MsgBox("Connection Failed  " + cnnADO.ConnectionString, MsgBoxStyle.SystemModal);
                            }
                    }
                }
                else // there is a ConnectionString so prompt from that
                {
                    ADODB.Connection cnnADO2 = new ADODB.Connection();
                    cnnADO2.ConnectionString = connect;

                    // PromptEdit takes its argument by ref as object, so the connection is boxed
                    // into an object variable that the dialog can read and update.
                    object cnnADO2tmp = cnnADO2; 

                    cnnADO.ConnectionString = connect;

                    // True only when the user confirms the dialog.
                    if (oDataLinks.PromptEdit(ref cnnADO2tmp))
                    {
                        // The edited connection is typed as object here, so its ConnectionString
                        // is read through late-bound reflection.
                        cnn.ConnectionString = cnnADO2tmp.GetType().InvokeMember("ConnectionString", System.Reflection.BindingFlags.GetProperty, null, cnnADO2tmp, null).ToString();

                        cnn.Open();
                        if ((cnn.State == System.Data.ConnectionState.Open))
                        {
                            strConn = cnnADO2tmp.GetType().InvokeMember("ConnectionString", System.Reflection.BindingFlags.GetProperty, null, cnnADO2tmp, null).ToString();
                            cnn.Close();
                        }
                        else
                        {
                            Interaction.MsgBox("Connection Failed  " + cnnADO2tmp.GetType().InvokeMember("ConnectionString", System.Reflection.BindingFlags.GetProperty, null, cnnADO2tmp, null).ToString(), MsgBoxStyle.SystemModal);
                        }
                    }
                }
                 

            }
            catch (Exception exc)
            {

                // Errors from the message box itself are swallowed so the method still reaches its
                // return.
                try
                {

                    Interaction.MsgBox("Error build connectionstring: " + exc.ToString(), MsgBoxStyle.SystemModal);

                }
                catch (Exception)
                {
                    //ignore
                }
            }
            return (strConn);
        }
    }
 

}
