' The screens are shown one at a time: Mono's WinForms is not safe for forms on parallel test threads.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
