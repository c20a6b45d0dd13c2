' The library keeps process-wide state (its pool and ADODB connections, open forms) as in the
' host program, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
