Imports Microsoft.Tools.WindowsInstallerXml.Bootstrapper

' Names the class that the Burn engine's managed host creates (BootstrapperCore.config names this assembly).
<Assembly: BootstrapperApplication(GetType(Model.CustomBootstrapperApplication))>
