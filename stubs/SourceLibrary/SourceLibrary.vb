' Remplaçant de SourceLibrary.dll : SyncMX exige sa présence dans son dossier
' (CgRequiredFiles) mais n'en appelle aucun membre ; l'assemblage reste donc vide.
