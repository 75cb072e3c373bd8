using System.Reflection;
using System.Runtime.CompilerServices;

[assembly: AssemblyTitle("ElvaZa")]
[assembly: InternalsVisibleTo("ElvaZa.Tests")]
