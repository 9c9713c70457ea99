' Declares three answer line styles, with Solid as the default value 0.
Option Explicit On
Imports DevComponents.DotNetBar.Controls
Namespace Properties.Common
    Public Enum AppearanceAnswerLinesEnumeration
        Solid
        Dot
        Dash
    End Enum
End Namespace
