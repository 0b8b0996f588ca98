Imports System.Runtime.CompilerServices

' The tests call the program's Friend modules and forms.
<Assembly: InternalsVisibleTo("TelreMex.Tests")>
