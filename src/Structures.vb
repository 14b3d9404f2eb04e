Imports System.Runtime.InteropServices

Namespace Structures
    ''' <summary>
    ''' The standard USB device descriptor (18 bytes), laid out so that the driver can fill it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure USB_DEVICE_DESCRIPTOR
        Public bLength As Byte
        Public bDescriptorType As Byte
        Public bcdUSB As UInt16
        Public bDeviceClass As Byte
        Public bDeviceSubClass As Byte
        Public bDeviceProtocol As Byte
        Public bMaxPacketSize0 As Byte
        Public idVendor As UInt16
        Public idProduct As UInt16
        Public bcdDevice As UInt16
        Public iManufacturer As Byte
        Public iProduct As Byte
        Public iSerialNumber As Byte
        Public bNumConfigurations As Byte
    End Structure
End Namespace
