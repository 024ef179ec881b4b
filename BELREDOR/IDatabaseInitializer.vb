Imports BELREDOR
Namespace Global.BELREDOR
Friend Interface IDatabaseInitializer
    Sub SetDatabaseInitializer()
End Interface: End Namespace
