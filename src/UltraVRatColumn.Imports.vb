Option Explicit On
Option Strict Off

Imports Microsoft.Win32
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.Constants

Imports Constants = ASBaseLibrary.Constants

Partial Public Class UltraVRatColumn
    Inherits ASBaseLibrary.VCRAtColumnBase1

End Class
