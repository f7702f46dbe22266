' log4net reads its settings (the <log4net> section of Alrevan.exe.config) when the program first logs.
<Assembly: log4net.Config.XmlConfigurator(Watch:=False)>
