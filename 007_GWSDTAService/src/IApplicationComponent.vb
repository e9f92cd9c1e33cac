' Contract for components that Application.Start starts with configs, database and audit logger.
Imports GDta.GDTAPersist

Public Interface IApplicationComponent

    Sub Start(configs As IEnumerable(Of Config), db As Database, logger As ILogger)

End Interface
