Partial Class Form1
    Inherits System.Windows.Forms.Form

    ' Lecture dans PictureBox1 par le graphe quartz : position (secondes), durée d'une image, contrôle du graphe.
    Friend mp As QuartzTypeLib.IMediaPosition
    Friend bs As QuartzTypeLib.IBasicVideo2
    Friend fg As QuartzTypeLib.FilgraphManager

End Class
