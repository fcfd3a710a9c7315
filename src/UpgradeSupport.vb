' Keeps one module-wide Excel Global instance, with Option Strict Off allowing late binding.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Module UpgradeSupport

    Friend ExcelGlobal_definst As New Excel.Global

End Module
