Imports System.Reflection

' What My.Application.Info gives the About box (title, version) and the splash (version): the latest release the
' code marks (4.1.3.5).
<Assembly: AssemblyTitle("iTradeConnect")>
<Assembly: AssemblyVersion("4.1.3.5")>
