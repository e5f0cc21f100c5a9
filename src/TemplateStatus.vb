''' <summary>
''' Defines an empty public class that holds no state or behavior.
''' </summary>
Public Class TemplateStatus

End Class
