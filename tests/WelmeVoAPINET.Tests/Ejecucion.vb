' The tests share one WinForms display, process-wide singletons (TransAct, the facades' call
' spacing) and a 2-core machine: they run one class at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
