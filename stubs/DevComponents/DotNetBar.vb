' Stand-in for the DevComponents DotNetBar and SuperGrid libraries, which no package registry serves.
' Only the members that the program calls, written from its callers; each control derives from the
' matching Windows Forms control and does the real work.
Namespace DevComponents.DotNetBar
End Namespace
