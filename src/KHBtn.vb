' Events a button raises when it is disabled or its visibility changes.
Imports System.Windows

Public Interface KHBtn

    Event BtnDisabled(oBtn As Object)
    Event BtnVisiblityChanged(oBtn As Object, oVis As Visibility)
End Interface
