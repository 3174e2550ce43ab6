' General Information about an assembly is controlled through the following
' set of attributes. Change these attribute values to modify the information
' associated with an assembly.

<Assembly: System.Reflection.AssemblyTitle("QSPro7X LD")>
<Assembly: System.Reflection.AssemblyDescription("Digital-signage content manager: media, playlists, layouts, channels and schedules for media players")>
<Assembly: System.Reflection.AssemblyCompany("MediaVendor")>
<Assembly: System.Reflection.AssemblyProduct("QSPro7X LD")>
<Assembly: System.Reflection.AssemblyCopyright("Copyright © MediaVendor")>
<Assembly: System.Reflection.AssemblyTrademark("")>

<Assembly: System.Runtime.InteropServices.ComVisible(False)>

'The following GUID is for the ID of the typelib if this project is exposed to COM
<Assembly: System.Runtime.InteropServices.Guid("6f0b8a52-3c1e-4d7a-9a64-2f1c0e5b7d41")>

' The tests drive the program through its default form instances and settings.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

<Assembly: System.Reflection.AssemblyVersion("7.0.0.0")>
<Assembly: System.Reflection.AssemblyFileVersion("7.0.0.0")>
