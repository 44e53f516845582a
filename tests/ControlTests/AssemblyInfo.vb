' Mono's WinForms must not be driven from several test threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
