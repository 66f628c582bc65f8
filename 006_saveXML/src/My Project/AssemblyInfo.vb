' PrivaVia (005) reads the receipts database's connection string from this program's Configuration.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("PrivaVia")>
