/// <summary>Callback interface implemented by managed bridge class.</summary>
public interface IManagedBridge
{

    /// <summary>Invokes managed implementation for IAcDxDataExchangeProgressListener::OnProgress.</summary>
    unsafe void ProgressCallBack(IAcDxDataExchangeProgressArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnFeatureToBeInserted.</summary>
    unsafe void FeatureToBeInsertedCallBack(AcDxDataExchangeFeatureToBeEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnFeatureInserted.</summary>
    unsafe void FeatureInsertedCallBack(AcDxDataExchangeFeatureEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnInsertFeatureCancelled.</summary>
    unsafe void FeatureInsertCancelledCallBack(AcDxDataExchangeFeatureEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnFeatureToBeUpdated.</summary>
    unsafe void FeatureToBeUpdatedCallBack(AcDxDataExchangeFeatureToBeEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnFeatureUpdated.</summary>
    unsafe void FeatureUpdatedCallBack(AcDxDataExchangeFeatureEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnUpdateFeatureCancelled.</summary>
    unsafe void FeatureUpdateCancelledCallBack(AcDxDataExchangeFeatureEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnFeatureToBeDeleted.</summary>
    unsafe void FeatureToBeDeletedCallBack(AcDxDataExchangeFeatureToBeEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnFeatureDeleted.</summary>
    unsafe void FeatureDeletedCallBack(AcDxDataExchangeFeatureEventArgs* args);

    /// <summary>Invokes managed implementation for IAcDxDataExchangeFeatureEventListener::OnDeleteFeatureCancelled.</summary>
    unsafe void FeatureDeleteCancelledCallBack(AcDxDataExchangeFeatureEventArgs* args);
}
