Imports System.Runtime.InteropServices

''' <summary>
''' Process-wide wrapper over the kernel32 error-mode calls; the mode applies to every thread of
''' this process.
''' </summary>
Public Class CCRErrorMode

#Region "Nested Enumerations"
  ''' <summary> 
  ''' Enumerates error mode bit flags. 
  ''' </summary>
  <Flags()>
  Public Enum ErrorModes As UInteger
    ' Use the system default, which is the force-off state 
    ''' <summary> 
    ''' Turns off error mode flags. 
    ''' </summary>
    SYSTEM_DEFAULT = &H0

    ' The system does not display the critical-error-handler message box 
    ''' <summary> 
    ''' Disables display of the critical-error-handler message box. 
    ''' </summary>
    SEM_FAILCRITICALERRORS = &H1

    ' The system automatically fixes memory alignment faults and makes 
    ' them invisible to the application. It does this for the calling process 
    ' and any descendant processes.This feature is only supported by 
    ' certain processor architectures. 
    ' After this value is set for a process, subsequent attempts to 
    ' clear the value are ignored. 
    ''' <summary> 
    ''' Automatically fixes memory alignment faults and make them invisible to the 
    ''' application. Affects current process and descendant processes.
    ''' </summary>
    SEM_NOALIGNMENTFAULTEXCEPT = &H4

    ' The system does not display the Windows Error Reporting dialog 
    ''' <summary> 
    ''' Disables display of the Windows Error Reporting dialog box. 
    ''' </summary>
    SEM_NOGPFAULTERRORBOX = &H2

    ' The system does not display a message box when it fails to find a file 
    ''' <summary> 
    ''' Disables display of message box when system cannot find a file. 
    ''' </summary>
    SEM_NOOPENFILEERRORBOX = &H8000
  End Enum

#End Region

#Region "DllImports"

  ''' <summary> 
  ''' Sets the error mode for all processes. 
  ''' </summary>
  ''' <param name="uMode">Error mode to set.</param>
  ''' <returns>Previous error mode. On Windows 7 this return value does not appear 
  ''' to be documented correctly, it should return a ErrorModes value (UInteger).</returns>
  ''' <remarks>
  ''' Windows platforms (tested from XP to 7). Call within applications to disable 
  ''' error mode alerts when calling shell (or similar) processes.
  ''' </remarks>
  <DllImport("kernel32", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
  Public Shared Function SetErrorMode(uMode As ErrorModes) As ErrorModes
  End Function

  ''' <summary> 
  ''' Returns error mode for application. 
  ''' </summary>
  ''' <returns>Returns error mode flags for Windows applications.</returns>
  ''' <remarks>
  ''' Call within applications to determine current error modes. Doesn't seem to work 
  ''' on Server 2008 R2 (Windows 7) with regards to flags that are set retain value, 
  ''' but function returns 1 rather than actual value (which might be documentation 
  ''' issue with error mode flags).
  ''' </remarks>
  <DllImport("kernel32", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
  Public Shared Function GetErrorMode() As ErrorModes
  End Function

#End Region

  ''' <summary>
  ''' Replaces the whole process error mode rather than adding a flag, then reports what the
  ''' system now holds.
  ''' </summary>
  Public Shared Function SetError() As ErrorModes
    ' This clears flags set earlier, such as SEM_NOGPFAULTERRORBOX, and leaves only
    ' SEM_FAILCRITICALERRORS requested. The previous mode it returns is discarded, so it cannot
    ' be restored later.
    SetErrorMode(ErrorModes.SEM_FAILCRITICALERRORS)
    ' Read back after the set so callers see the mode in effect. For example, 1 when only
    ' critical-error boxes are off, or 5 (1 + 4) if alignment fixing was set earlier and cannot
    ' be cleared.
    Return GetErrorMode()
  End Function


End Class
