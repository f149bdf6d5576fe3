Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Event GetPassKeyNewCompleted As GetPassKeyNewCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPassKeyCompleted As GetPassKeyCompletedEventHandler
        
        '''<remarks/>
        Public Event CdkeyBlockCompleted As CdkeyBlockCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPublicPortCompleted As GetPublicPortCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdatePublicIPCompleted As UpdatePublicIPCompletedEventHandler
        
        '''<remarks/>
        Public Event CHKSTCompleted As CHKSTCompletedEventHandler
        
        '''<remarks/>
        Public Event GetOGCompleted As GetOGCompletedEventHandler
        
        '''<remarks/>
        Public Event CheckCDKeyGSTCompleted As CheckCDKeyGSTCompletedEventHandler
        
        '''<remarks/>
        Public Event SendMailwithAttachmentCompleted As SendMailwithAttachmentCompletedEventHandler
        
        '''<remarks/>
        Public Event BindPatchProductMasterCompleted As BindPatchProductMasterCompletedEventHandler
        
        '''<remarks/>
        Public Event SendMailCompleted As SendMailCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateSetupDownloadRequestCompleted As UpdateSetupDownloadRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveDetailExtCompleted As SaveDetailExtCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveDetailCompleted As SaveDetailCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveDetailTestCompleted As SaveDetailTestCompletedEventHandler
        
        '''<remarks/>
        Public Event LogTdsDetailCompleted As LogTdsDetailCompletedEventHandler
        
        '''<remarks/>
        Public Event CheckDCompleted As CheckDCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateSetupDownloadRequestCompleted As CreateSetupDownloadRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event CheckRequestCompleted As CheckRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event GetSrvDateCompleted As GetSrvDateCompletedEventHandler
        
        '''<remarks/>
        Public Event GetnewsCompleted As GetnewsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetHashCompleted As GetHashCompletedEventHandler
        
        '''<remarks/>
        Public Event CheckLicPeriodCompleted As CheckLicPeriodCompletedEventHandler
        
    End Class
    
End Namespace
