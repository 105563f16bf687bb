' Declares an empty public Window1 class in the Video namespace.
Imports System.Windows
Imports EVRITRO.VistaP2P.WPF
Imports EVRITRO.VistaP2P.WPF.Network
Imports EVRITRO.VistaP2P.WPF.Media
Namespace Video
Public Class Window1
End Class
End Namespace
