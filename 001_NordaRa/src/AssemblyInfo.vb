' The part's product name, as a Visual Basic project's AssemblyInfo gives it: Application.ProductName keys the
' offcut control's GetSetting/SaveSetting values, and where no entry assembly names the product (a host that
' loads the part, such as the test host) it is read from here; empty, SaveSetting refuses it.
<Assembly: System.Reflection.AssemblyProduct("NordaRa")>
