/*
 * Finds a saved license key for a component type at run time. It first looks for a license file
 * named in the application domain setup. Failing that, it reads embedded .licenses resources,
 * trying the entry assembly and then every other loaded assembly that is not dynamic. Each license
 * stream is a serialized array whose first element names the file in upper case and whose second
 * is a Hashtable from type names to keys, matched while ignoring the Version part.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Permissions;
using System.Runtime.Serialization.Formatters.Binary;

namespace Janus.Windows.CalendarCombo
{
    internal class CustomLicenseContext : LicenseContext
    {
        public override string GetSavedLicenseKey(Type type, Assembly resourceAssembly)
        {
            Uri licenseUri = null;
            // Only when no resource assembly is given is the application's license file
            // considered, resolved against the application base directory.
            if(resourceAssembly == null)
            {
                string licenseFile = AppDomain.CurrentDomain.SetupInformation.LicenseFile;
                FileIOPermission permission = new FileIOPermission(PermissionState.Unrestricted);
                // The assertion covers only the read of ApplicationBase and is reverted in
                // finally.
                permission.Assert();
                string applicationBase;
                try
                {
                    applicationBase = AppDomain.CurrentDomain.SetupInformation.ApplicationBase;
                }
                finally
                {
                    CodeAccessPermission.RevertAssert();
                }
                if(licenseFile !=null && applicationBase !=null)
                {
                    licenseUri = new Uri(new Uri(applicationBase), licenseFile);
                }
            }
            if(licenseUri == null)
            {
                // Whether or not resourceAssembly was supplied, this branch searches the entry
                // assembly first, and the first non-empty key found is returned.
                resourceAssembly = Assembly.GetEntryAssembly();
                string key = null;
                if(resourceAssembly !=null)
                {
                    key = this.GetLicenseKey(type, resourceAssembly);
                }
                if(key != null && key.Length > 0)
                {
                    return key;
                }
                else
                {
                    foreach(Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
                    {
                        // Dynamic assemblies built with AssemblyBuilder are skipped.
                        if(!(assembly is System.Reflection.Emit.AssemblyBuilder))
                        {
                            key = this.GetLicenseKey(type, assembly);
                            if(key !=null && key.Length > 0)
                            {
                                return key;
                            }
                        }
                    }
                }
            }
            else
            {
                Stream licenseStream = OpenStream(licenseUri);
                if(licenseStream != null)
                {
                    string[] segments = licenseUri.Segments;
                    // The expected name is the file name without its last extension:
                    // App.exe.licenses gives App.exe.
                    string fileName = segments[segments.Length - 1];
                    string baseName = fileName.Substring(0, fileName.LastIndexOf("."));
                    return this.GetLicenseKey(type, baseName, licenseStream);
                }
            }
            return null;
        }
        private string GetLicenseKey(Type type, Assembly assembly)
        {
            // The resource name comes from the assembly's file name, so an assembly loaded from
            // App.exe is searched for App.exe.licenses, first by exact name and then ignoring
            // case.
            string fileName = new Uri(assembly.EscapedCodeBase, true).LocalPath;
            fileName = new System.IO.FileInfo(fileName).Name;
            Stream licenseStream = assembly.GetManifestResourceStream(fileName + ".licenses");
            if(licenseStream == null)
            {
                licenseStream = this.FindResourceStream(assembly,fileName + ".licenses");
            }
            return this.GetLicenseKey(type,fileName,licenseStream);
        }
        /// <summary>
        /// Returns null when the stream is missing or its header name does not match.
        /// </summary>
        private string GetLicenseKey(Type type,string fileName,Stream licenseStream)
        {
            Hashtable licenseKeys = null;
            if(licenseStream !=null)
            {
                licenseKeys = this.ReadLicenseKeys(licenseStream, fileName.ToUpper(System.Globalization.CultureInfo.InvariantCulture));
            }
            if(licenseKeys !=null)
            {
                // Type names are compared without their Version part, so entries that differ only
                // in Version= still match; the comparison is case sensitive.
                string typeName = this.RemoveVersion(type.AssemblyQualifiedName);
                string keyName = type.AssemblyQualifiedName;
                foreach(object entry in licenseKeys.Keys)
                {
                    string entryName = entry as string;
                    if(entryName !=null)
                    {
                        entryName = this.RemoveVersion(entryName);
                        if(string.Compare(typeName,entryName,false,System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            // The stored entry name is used for the lookup. With no match the full
                            // assembly-qualified name is tried instead, and the Hashtable indexer
                            // yields null for a missing key.
                            keyName = entry as string;
                            break;
                        }
                    }
                }
                return (string) licenseKeys[keyName];
            }
            return null;
        }
        /// <summary>
        /// Looks for a resource whose name equals resourceName, ignoring case under the invariant
        /// culture; if none does, the name is passed on unchanged.
        /// </summary>
        private Stream FindResourceStream(Assembly assembly,string resourceName)
        {
            System.Globalization.CompareInfo compareInfo = System.Globalization.CultureInfo.InvariantCulture.CompareInfo;
            string[] resourceNames = assembly.GetManifestResourceNames();
            foreach(string name in resourceNames)
            {
                if(compareInfo.Compare(name,resourceName,System.Globalization.CompareOptions.IgnoreCase) == 0)
                {
                    resourceName = name;
                    break;
                }
            }
            return assembly.GetManifestResourceStream(resourceName);
        }
        private Hashtable ReadLicenseKeys(Stream licenseStream,string expectedName)
        {
            IFormatter formatter = new BinaryFormatter();
            // During deserialization, permissions are limited to the serialization formatter
            // permission, which is also asserted; both are reverted in finally.
            new SecurityPermission(SecurityPermissionFlag.SerializationFormatter).PermitOnly();
            new SecurityPermission(SecurityPermissionFlag.SerializationFormatter).Assert();
            object content;
            try
            {
                content = formatter.Deserialize(licenseStream);
            }
            finally
            {
                CodeAccessPermission.RevertAssert();
                SecurityPermission.RevertPermitOnly();
            }
            if(content is object[])
            {
                object[] values = (object[]) content;
                // The first element must equal the upper-cased file name, for example APP.EXE; any
                // other content gives null.
                if(values[0] is string && (string) values[0] == expectedName)
                {
                    return (Hashtable) values[1];
                }
            }
            return null;
        }
        /// <summary>
        /// Removes the Version part of an assembly-qualified name. In "T, A, Version=V, Culture=C",
        /// the text from Version= through the following comma and space is removed, giving "T, A,
        /// Culture=C". When Version= comes last, the two characters before it are dropped too, so
        /// "T, A, Version=V" becomes "T, A".
        /// </summary>
        private string RemoveVersion(string typeName)
        {
            int versionIndex = typeName.IndexOf("Version=");
            if(versionIndex == -1)
            {
                return typeName;
            }
            int commaIndex = typeName.IndexOf(',',versionIndex + 1);
            if(commaIndex == -1)
            {
                versionIndex-=2;
                return typeName.Substring(0,versionIndex);
            }
            else
            {
                commaIndex+=2;
                return typeName.Remove(versionIndex,commaIndex - versionIndex);
            }
        }
        internal static Stream OpenStream(Uri uri)
        {
            Stream stream = null;
            PermissionSet permissions = new System.Security.PermissionSet(PermissionState.Unrestricted);
            permissions.Assert();
            try
            {
                // WebClient.OpenRead accepts file URIs as well as network ones; any failure is
                // swallowed and null is returned.
                stream = new WebClient().OpenRead(uri.ToString());
            }
            catch(Exception)
            {}
            finally
            {
                CodeAccessPermission.RevertAssert();
            }
            return stream;
        }
    }
}
