' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.*), on System.Windows.Forms.
