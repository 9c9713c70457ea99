' Stand-in for the VisualHint SmartPropertyGrid library, which no package registry serves.
' Only the members that the program calls, written from its callers; the grid binds its rows to
' real properties by reflection and does the real work with Windows Forms.
Namespace VisualHint.SmartPropertyGrid
End Namespace
