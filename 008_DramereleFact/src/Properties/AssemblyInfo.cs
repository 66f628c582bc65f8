using System.Reflection;
using System.Runtime.CompilerServices;

[assembly: AssemblyTitle("Dramerel.eFact.SDK")]
[assembly: AssemblyVersion("4.0.0.0")]
[assembly: AssemblyFileVersion("4.0.0.0")]
[assembly: InternalsVisibleTo("Dramerel.eFact.Tests")]
