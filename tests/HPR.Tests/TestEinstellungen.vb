' Die Teile halten ihren Zustand in Modulen (Pfade, Verbindungen, Einstellungen): die Tests laufen nacheinander.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
