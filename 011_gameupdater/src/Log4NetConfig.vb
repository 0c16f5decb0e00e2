' log4net reads the log4net section of GameUpdater.exe.config when the first logger is asked for.
<Assembly: log4net.Config.XmlConfigurator()>
