using System;
using System.Runtime.InteropServices;

/// Make user32.dll functions available to C#
public class user32
{
    /// <summary>
    /// The int is passed straight to the Win32 MessageBeep sound type argument.
    /// </summary>
    [DllImport("user32.dll")]
    public static extern Boolean MessageBeep(int soundtype);

}
