' The tests share the CUPS queues and the settings file.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
