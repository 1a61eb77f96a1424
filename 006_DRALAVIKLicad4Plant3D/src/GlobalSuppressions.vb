Imports System.Diagnostics.CodeAnalysis

<Assembly: SuppressMessage("Performance", "CA1822", Scope:="type", Target:="~T:DRALAVIK.Licad4Plant3D.Math")>
