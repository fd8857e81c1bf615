Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports MelbeVik.Framework
Imports Frame = MelbeVik.Framework

Namespace Framework



End Namespace
