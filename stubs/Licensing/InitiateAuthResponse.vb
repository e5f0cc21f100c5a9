' Stand-in for AWSSDK.CognitoIdentityProvider: the sign-in answer Amazon.CognitoIdentityProvider.Model.InitiateAuthResponse, on the served AWSSDK.Core.
Namespace Amazon.CognitoIdentityProvider.Model
    Public Class InitiateAuthResponse
        Inherits Global.Amazon.Runtime.AmazonWebServiceResponse
    End Class
End Namespace
