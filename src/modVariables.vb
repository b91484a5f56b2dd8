''' <summary>
''' Holds one CounterPointPresentation and one CounterPointShape reference, shared project-wide.
''' </summary>
Module modVariables

    Friend _PresentationProperties As CounterPointPresentation
    Friend _ShapeProperties As CounterPointShape

End Module
