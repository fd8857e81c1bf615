' Marks types that receive an SWTaskPane through Initialize.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports MelbeVik.Framework
Imports Frame = MelbeVik.Framework


Public Interface IRequiresTaskPane

  Sub Initialize(ByVal taskPane As SWTaskPane)

End Interface
