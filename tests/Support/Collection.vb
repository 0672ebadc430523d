' The program's forms share one thread and one SQL Server stand-in, so the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
