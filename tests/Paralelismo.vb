' The data-access classes share one connection (Loguin.DAL.Conexao) and one connection string, so
' test classes that each make a fresh database must not run at the same time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
