Option Compare Text

''' <summary>
''' Demonstrates ComputeHash and VerifyHash for each supported algorithm. Each "good" line should
''' print True and each "bad" line False. The hash strings change on every run because ComputeHash
''' draws a fresh random salt when passed Nothing.
''' </summary>
Module ModHash

    '
    ' Computes hash values on clear text using different hash algorithms
    ' and salts, and verifies hash values on clear text inputs.
    Sub Main()

        Dim pwd As String = "myP@5sw0rd"
        Dim invalidPwd As String = "password"

        Dim hash1 As String
        Dim hash2 As String
        Dim hash3 As String
        Dim hash4 As String
        Dim hash5 As String

        ' Passing Nothing as the salt makes ComputeHash generate one. VerifyHash later reads that
        ' salt back out of the returned string.
        hash1 = SimpleHash.ComputeHash(pwd, "MD5", Nothing)
        hash2 = SimpleHash.ComputeHash(pwd, "SHA1", Nothing)
        hash3 = SimpleHash.ComputeHash(pwd, "SHA256", Nothing)
        hash4 = SimpleHash.ComputeHash(pwd, "SHA384", Nothing)
        hash5 = SimpleHash.ComputeHash(pwd, "SHA512", Nothing)

        Console.WriteLine("COMPUTING HASH VALUES")
        Console.WriteLine("")
        Console.WriteLine("MD5   : {0}", hash1)
        Console.WriteLine("SHA1  : {0}", hash2)
        Console.WriteLine("SHA256: {0}", hash3)
        Console.WriteLine("SHA384: {0}", hash4)
        Console.WriteLine("SHA512: {0}", hash5)

        Console.WriteLine("")
        Console.WriteLine("COMPARING PASSWORD HASHES")
        Console.WriteLine("")
        ' Verification must use the same algorithm name as hashing. Otherwise VerifyHash splits
        ' hash and salt at the wrong byte offset.
        Console.WriteLine("MD5    (good): {0}", SimpleHash.VerifyHash(pwd, "MD5", hash1).ToString())
        Console.WriteLine("MD5    (bad) : {0}", SimpleHash.VerifyHash(invalidPwd, "MD5", hash1).ToString())

        Console.WriteLine("SHA1   (good): {0}", SimpleHash.VerifyHash(pwd, "SHA1", hash2).ToString())
        Console.WriteLine("SHA1   (bad) : {0}", SimpleHash.VerifyHash(invalidPwd, "SHA1", hash2).ToString())

        Console.WriteLine("SHA256 (good): {0}", SimpleHash.VerifyHash(pwd, "SHA256", hash3).ToString())
        Console.WriteLine("SHA256 (bad) : {0}", SimpleHash.VerifyHash(invalidPwd, "SHA256", hash3).ToString())

        Console.WriteLine("SHA384 (good): {0}", SimpleHash.VerifyHash(pwd, "SHA384", hash4).ToString())
        Console.WriteLine("SHA384 (bad) : {0}", SimpleHash.VerifyHash(invalidPwd, "SHA384", hash4).ToString())

        Console.WriteLine("SHA512 (good): {0}", SimpleHash.VerifyHash(pwd, "SHA512", hash5).ToString())
        Console.WriteLine("SHA512 (bad) : {0}", SimpleHash.VerifyHash(invalidPwd, "SHA512", hash5).ToString())

    End Sub

    ''' <summary>
    ''' The string returned by ComputeHash is base64 of the hash bytes followed by the salt bytes.
    ''' VerifyHash depends on exactly this layout.
    ''' </summary>
    Class SimpleHash

        '
        ' Computes the hash value for the specified plain text using the specified
        ' hashing algorithm and optional salt bytes. If hash algorithm is not specified,
        ' MD5 will be used. If salt bytes are not specified (passed as a null value)
        ' then a 4- to 7-byte (randomly chosen) salt value will be generated and used
        ' by this function.
        '
        ' Parameters:
        '   plainText     - Plaintext value to be hashed. The function does not
        '                   check whether this parameter is null.
        '   hashAlgorithm - Name of the hash algorithm. Allowed values are: "MD5",
        '                   "SHA1", "SHA256", "SHA384", and "SHA512" (if any value other
        '                   than these is passed, MD5 hashing algorithm will be used).
        '                   This value is case-insensitive.
        '   saltBytes     - Salt bytes. This parameter may be null, in which case
        '                   a random salt value will be generated.
        '
        ' Returns:
        '   Hash value formatted as a base64-encoded string.
        Shared Function ComputeHash(ByVal plainText As String, ByVal hashAlgorithm As String, ByVal saltBytes As Byte()) As String
            ' If salt is not specified, generate it on the fly
            Dim minSaltSize As Integer = 4
            ' Random.Next excludes the upper bound, so the generated salt is 4 to 7 bytes long.
            Dim maxSaltSize As Integer = 8


            ' Only Nothing triggers generation. An empty array is used as given, so the text is
            ' hashed with no salt and nothing is appended.
            If (saltBytes Is Nothing) Then
                Dim rand As Random = New Random
                Dim saltSize As Integer = rand.Next(minSaltSize, maxSaltSize)

                ' Allocate a byte array, which will hold the salt.
                saltBytes = New Byte(saltSize - 1) {}

                ' Initialize a random number generator.
                Dim rng As System.Security.Cryptography.RNGCryptoServiceProvider = New System.Security.Cryptography.RNGCryptoServiceProvider

                ' Fill the salt with cryptographically strong byte values.
                rng.GetNonZeroBytes(saltBytes)
            End If

            ' Convert plain text into a byte array.
            Dim plainTextBytes As Byte() = Text.Encoding.UTF8.GetBytes(plainText)

            ' Allocate array, which will hold plain text and salt.
            Dim plainTextWithSaltBytes As Byte() = New Byte(plainTextBytes.Length + saltBytes.Length - 1) {}

            ' Copy plain text bytes into resulting array.
            Dim i As Integer
            For i = 0 To plainTextBytes.Length - 1
                plainTextWithSaltBytes(i) = plainTextBytes(i)
            Next

            ' Append salt bytes to the resulting array.
            For i = 0 To saltBytes.Length - 1
                ' The salt goes after the plain text bytes. VerifyHash must rebuild the input in
                ' the same order to get the same hash.
                plainTextWithSaltBytes(plainTextBytes.Length + i) = saltBytes(i)
            Next

            ' Because we support multiple hashing algorithms, we must define
            ' hash object as a common (abstract) base class. We will specify the
            ' actual hashing algorithm class later during object creation.
            Dim hash As System.Security.Cryptography.HashAlgorithm

            ' Make sure hashing algorithm name is specified.
            If hashAlgorithm Is Nothing Then
                ' A missing name falls through to Case Else, so it hashes with MD5, the same
                ' fallback VerifyHash assumes.
                hashAlgorithm = ""
            End If

            ' Initialize appropriate hashing algorithm class.
            Select Case hashAlgorithm.ToUpper
                Case "SHA1"
                    hash = New System.Security.Cryptography.SHA1Managed()
                Case "SHA256"
                    hash = New System.Security.Cryptography.SHA256Managed()
                Case "SHA384"
                    hash = New System.Security.Cryptography.SHA384Managed()
                Case "SHA512"
                    hash = New System.Security.Cryptography.SHA512Managed()
                Case Else
                    ' Every name not matched above, including misspellings, lands here.
                    ' VerifyHash's Case Else assumes the same 16-byte MD5 size, so the two stay
                    ' consistent.
                    hash = New System.Security.Cryptography.MD5CryptoServiceProvider()
            End Select

            ' Compute hash value of our plain text with appended salt.
            Dim hashBytes As Byte() = hash.ComputeHash(plainTextWithSaltBytes)

            ' Create array which will hold hash and original salt bytes.
            Dim hashWithSaltBytes As Byte() = New Byte(hashBytes.Length + saltBytes.Length - 1) {}

            ' Copy hash bytes into resulting array.
            For i = 0 To hashBytes.Length - 1
                hashWithSaltBytes(i) = hashBytes(i)
            Next

            ' Append salt bytes to the result.
            For i = 0 To saltBytes.Length - 1
                ' Example: SHA256 gives 32 bytes, plus a 4-byte salt, makes 36 bytes, which encode
                ' to 48 base64 characters. A 7-byte salt gives 39 bytes and 52 characters.
                hashWithSaltBytes(hashBytes.Length + i) = saltBytes(i)
            Next

            ' Convert result into a base64-encoded string.
            Dim hashValue As String = Convert.ToBase64String(hashWithSaltBytes)

            ' Return the result.
            Return hashValue
        End Function

        '
        ' Compares a hash of the specified plain text value to a given hash value. Plain text
        ' is hashed with the same salt value as the original hash.
        '
        ' Parameters:
        '   plainText     - Plain text to be verified against the specified hash. The
        '                   function does not check whether this parameter is null.
        '   hashAlgorithm - Name of the hash algorithm. Allowed values are: "MD5",
        '                   "SHA1", "SHA256", "SHA384", and "SHA512" (if any value other
        '                   than these is passed, the MD5 hashing algorithm will be used).
        '                   This value is case-insensitive.
        '   hashValue     - Base64-encoded hash value produced by ComputeHash function.
        '                   This value includes the original salt appended to it.
        '
        ' Returns:
        '   If computed hash mataches the specified hash the function the return value
        '   is true; otherwise, the function returns false.
        Public Shared Function VerifyHash( _
                                           ByVal plainText As String, _
                                           ByVal hashAlgorithm As String, _
                                           ByVal hashValue As String) As Boolean

            ' Convert base64-encoded hash value into a byte array.
            Dim hashWithSaltBytes As Byte() = Convert.FromBase64String(hashValue)

            ' Make sure hashing algorithm name is specified.
            If hashAlgorithm Is Nothing Then
                ' Kept in step with ComputeHash: Nothing selects the MD5 size below.
                hashAlgorithm = ""
            End If

            ' We must know size of hash (without salt).
            Dim hashSizeInBits As Integer

            ' Size of hash is based on the specified algorithm.
            Select Case hashAlgorithm.ToUpper
                ' These sizes must match the algorithms chosen in ComputeHash. They are 20, 32,
                ' 48, 64 and 16 bytes after the division below.
                Case "SHA1"
                    hashSizeInBits = 160
                Case "SHA256"
                    hashSizeInBits = 256
                Case "SHA384"
                    hashSizeInBits = 384
                Case "SHA512"
                    hashSizeInBits = 512
                Case Else ' Must be MD5
                    hashSizeInBits = 128
            End Select

            ' Convert size of hash from bits to bytes.
            Dim hashSizeInBytes As Integer = CInt(hashSizeInBits / 8)

            ' Make sure that the specified hash value is long enough.
            If (hashWithSaltBytes.Length < hashSizeInBytes) Then
                ' A value exactly as long as the hash is accepted and yields an empty salt.
                ' ComputeHash then hashes with no salt instead of generating one.
                Return False
            End If

            ' Allocate array to hold original salt bytes retrieved from hash.
            Dim saltBytes As Byte() = New Byte(hashWithSaltBytes.Length - hashSizeInBytes - 1) {}

            ' Copy salt from the end of the hash to the new array.
            Dim i As Integer
            For i = 0 To saltBytes.Length - 1
                ' Everything after the first hashSizeInBytes bytes is taken as salt, whatever its
                ' length.
                saltBytes(i) = hashWithSaltBytes(hashSizeInBytes + i)
            Next

            ' Compute a new hash string.
            Dim expectedHashString As String = _
            HTML5Assist.ModHash.SimpleHash.ComputeHash(plainText, hashAlgorithm, saltBytes)


            ' If the computed hash matches the specified hash,
            ' the plain text value must be correct.
            Return (hashValue = expectedHashString)
        End Function
    End Class

End Module ' Module Hash
