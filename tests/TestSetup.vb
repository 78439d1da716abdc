' The parts keep shared state (MessageManager, NameSpaceManager, counters) and the forms share
' one display, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
