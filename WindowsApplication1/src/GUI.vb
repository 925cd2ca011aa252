''' <summary>
''' Declares an empty form type that adds nothing to the Form base class.
''' </summary>
Class GUI
    Inherits Form

End Class
