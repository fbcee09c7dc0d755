' log4net reads its settings from Belleno.exe.config (App.config).
<Assembly: log4net.Config.XmlConfigurator()>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Belleno.Tests")>
