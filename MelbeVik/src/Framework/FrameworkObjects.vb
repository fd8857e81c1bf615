' Declares the handler signature for command-invoke events, carrying CommandInvokeEventArgs.
Imports MelbeVik.Framework

Namespace Framework
Public Delegate Sub CommandInvokeEventHandler(ByVal sender As Object, ByVal e As CommandInvokeEventArgs)
End Namespace
