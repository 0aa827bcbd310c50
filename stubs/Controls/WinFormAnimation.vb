' Stand-in for the WinFormAnimation library: only the KnownAnimationFunctions enum,
' which the ventanaLoad designer assigns to CircularProgressBar.AnimationFunction.

Namespace WinFormAnimation

    Public Enum KnownAnimationFunctions
        Liner
    End Enum

End Namespace
