''' <summary>
''' Declares the native entry points of a fingerprint capture library (ID_FprCap.dll) and a matching
''' library (ID_Fpr.dll). FingerprintCheck calls LIVESCAN_Init and FP_Begin once. It then repeats
''' BeginCapture, GetFPRawData, GetQualityScore, ImageMatch and EndCapture for each capture.
''' </summary>
Public Class FingerprintProcess
    Declare Function LIVESCAN_Init Lib "ID_FprCap.dll" () As Integer  '初始化指纹仪状态

    Declare Function LIVESCAN_Close Lib "ID_FprCap.dll" () As Integer ''关闭指纹模块

    Declare Function LIVESCAN_GetFPBmpData Lib "ID_FprCap.dll" (ByVal nChannel As Integer, ByVal pBmpData() As Byte) As Integer ''获取指纹图片

    ''' <summary>
    ''' The caller allocates the byte array; FingerprintCheck passes a 92161-byte buffer and takes a
    ''' result above 0 as success.
    ''' </summary>
    Declare Function LIVESCAN_GetFPRawData Lib "ID_FprCap.dll" (ByVal nChannel As Integer, ByVal pBmpData() As Byte) As Integer  '获取指纹原始数据

    Declare Function LIVESCAN_GetDesc Lib "ID_FprCap.dll" (ByVal pBmpData() As Byte) As Integer   '获取指纹仪硬件信息

    Declare Function LIVESCAN_GetErrorInfo Lib "ID_FprCap.dll" (ByVal nErrorNo As Integer, ByVal pszErrorInfo() As Byte) As Integer   '获取指纹仪的错误信息

    Declare Function LIVESCAN_SetBright Lib "ID_FprCap.dll" (ByVal nChannel As Integer, ByVal nBright As Integer) As Integer  '设置指纹仪的亮度

    Declare Function LIVESCAN_SetContrast Lib "ID_FprCap.dll" (ByVal nChannel As Integer, ByVal nContrast As Integer) As Integer ''设置指纹仪的对比度

    Declare Function LIVESCAN_Setup Lib "ID_FprCap.dll" () As Integer '''弹出指纹仪设置界面

    Declare Function LIVESCAN_BeginCapture Lib "ID_FprCap.dll" (ByVal nChannel As Integer) As Integer '开始捕捉指纹

    Declare Function LIVESCAN_EndCapture Lib "ID_FprCap.dll" (ByVal nChannel As Integer) As Integer '关闭捕捉指纹


    Declare Function LIVESCAN_IsSupportSetup Lib "ID_FprCap.dll" () As Integer '查看指纹仪是否支持参数设置功能


    Declare Function LIVESCAN_GetVersion Lib "ID_FprCap.dll" () As Integer '''获取指纹仪版本信息

    Declare Function FP_GetVersion Lib "ID_Fpr.dll" (ByVal code() As Byte) As Integer '获取指纹模板版本信息

    Declare Function FP_Begin Lib "ID_Fpr.dll" () As Integer  '开始指纹算法

    ''' <summary>
    ''' The feature template is passed as a raw pointer; FingerprintCheck points it at one 512-byte
    ''' template and reads the similarity from element 0.
    ''' </summary>
    Declare Function FP_ImageMatch Lib "ID_Fpr.dll" (ByVal pFingerImgBuf() As Byte, ByVal pFeatureData As IntPtr, ByVal pfSimilarity() As Single) As Integer '指纹对比（第一个参数是从指纹模块中获取到的，第二个参数是从身份证上读取到的，第三个是一个相似度系数,一般>55才能通过）

    ''' <summary>
    ''' The quality value is written into the first byte of pnScore.
    ''' </summary>
    Declare Function FP_GetQualityScore Lib "ID_Fpr.dll" (ByVal pFingerImgBuf() As Byte, ByVal pnScore() As Byte) As Integer '获取图片的质量值（一般>55才对指纹信息进行处理）

    Declare Function FP_End Lib "ID_Fpr.dll" () As Integer   '结束指纹算法
End Class
