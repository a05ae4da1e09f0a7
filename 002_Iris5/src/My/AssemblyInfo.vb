' Name and version of the program, read through My.Application.Info by FrmAbout, the main window's
' bottom bar, the report (ClsProg) and the update check (ZenvozoAttiv.VerificaAggiorn). The version is
' the last one the project file format names (modIO: "Versione 5.1.0.5").
<Assembly: System.Reflection.AssemblyTitle("IRIS")>
<Assembly: System.Reflection.AssemblyProduct("IRIS")>
<Assembly: System.Reflection.AssemblyVersion("5.1.0.5")>
