Imports projRuntimeControls.modRuntimeControls
Imports projNetMain.Utils

Partial Class clsHandleRuntimeControls

End Class
