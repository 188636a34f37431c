/*
 * Wraps native helpers for BSTRs, VARIANTs, growable byte buffers, exception text, Java proxy
 * teardown and index iterators, all through raw pointers and fixed byte offsets into the objects
 * they touch. Errors go through bov, which turns an HRESULT into a thrown MFC exception. bow feeds
 * it from the thread's last Win32 error, and the buffer and conversion code calls one or the other
 * when an argument check, an allocation or a conversion fails. bsi, bsd, bry and brz share one
 * layout: a buffer pointer at offset 0, then a 128-byte inline buffer at offset 4, which must
 * never be passed to free.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

internal class Module1
{
    /// <summary>
    /// Raises hr as an exception and does not return normally. -2147024882 (0x8007000E) goes to
    /// AfxThrowMemoryException. Every other value goes to AfxThrowOleException, including zero or
    /// other non-negative codes if a caller passes one.
    /// </summary>
    internal static void bov(int hr)
    {
        if (hr == -2147024882)
        {
            AfxThrowMemoryException();
        }

        AfxThrowOleException(hr);
    }
    internal static void bow()
    {
        // Converts the thread's last Win32 error into an HRESULT before raising it, so this must
        // run right after the failing API call, before anything else can overwrite the error.
        uint lastError = GetLastError();
        uint hr;
        // Values that are zero or negative as an int are already in HRESULT form and pass through
        // unchanged. A last error of 0 therefore still reaches bov and is raised as hr 0.
        if ((int)lastError <= 0)
        {
            hr = lastError;
        }
        else
        {
            // Positive codes keep their low 16 bits and get 0x80070000 or'd in, the
            // HRESULT_FROM_WIN32 form. For example, error 5 becomes 0x80070005, which is
            // -2147024891 as an int.
            hr = (lastError & 65535u) | 2147942400u;
        }

        bov((int)hr);
    }
    /// <summary>
    /// Assignment from another CComBSTR, whose only state is the BSTR pointer in its first int. A
    /// null source stores null. Otherwise SysAllocStringByteLen copies exactly SysStringByteLen
    /// bytes, so embedded zero characters and odd byte lengths survive the copy.
    /// </summary>
    [SpecialName]
    internal unsafe static ATL.CComBSTR* bpa(ATL.CComBSTR* pThis, ATL.CComBSTR* src)
    {
        char* copy;
        uint sourceLen = (uint)(*(int*)src);
        if (sourceLen == 0u)
        {
            copy = null;
        }
        else
        {
            copy = (char*)SysAllocStringByteLen((byte*)(*(int*)src), SysStringByteLen(sourceLen));
        }

        *(int*)pThis = (int)copy;
        // The new pointer is stored before this check, so a failed copy leaves the target null
        // when the out-of-memory error is raised. A null source that stores null does not count as
        // a failure.
        if (*(int*)src != 0 && copy == null)
        {
            bov(-2147024882);
        }

        return pThis;
    }
    /// <summary>
    /// Returns a fresh duplicate of the wrapped BSTR that no object here keeps, or null for a null
    /// BSTR. Unlike bpa, a failed allocation is not raised and shows up only as a null return.
    /// </summary>
    internal unsafe static char* bpb(ATL.CComBSTR* pThis)
    {
        uint length = (uint)(*(int*)pThis);
        if (length == 0u)
        {
            return null;
        }

        return (char*)SysAllocStringByteLen((byte*)(*(int*)pThis), SysStringByteLen(length));
    }
    /// <summary>
    /// True only when the BSTR pointer is null. An allocated empty string counts as non-null here.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool bpc(ATL.CComBSTR* pThis)
    {
        return *(int*)pThis == 0;
    }
    /// <summary>
    /// Copy construction. The type field (the first short) is zeroed first because VariantCopy
    /// clears its destination before copying, and it must not act on leftover bytes. On failure,
    /// the variant gets type 10 with the HRESULT stored in its value slot at byte offset 8, and
    /// then the error is thrown.
    /// </summary>
    [SpecialName]
    internal unsafe static ATL.CComVariant* bqj(ATL.CComVariant* pThis, ATL.CComVariant* varSrc)
    {
        *(short*)pThis = 0;
        int hr = VariantCopy((tagVARIANT*)pThis, (tagVARIANT*)varSrc);
        if (hr < 0)
        {
            *(short*)pThis = 10;
            *(int*)((byte*)pThis + 8) = hr;
            bov(hr);
        }

        return pThis;
    }
    /// <summary>
    /// The same copy without any error handling: the VariantCopy HRESULT is returned to the caller.
    /// The type field is not preset, so pThis must already hold a valid variant.
    /// </summary>
    internal unsafe static int bqk(ATL.CComVariant* pThis, tagVARIANT* pSrc)
    {
        return VariantCopy((tagVARIANT*)pThis, pSrc);
    }
    /// <summary>
    /// Assignment from a raw VARIANT with the same failure marking and throw as bqj. The type is
    /// not preset, so pThis must already be initialized. Because VariantCopy clears it first, the
    /// old value is released before the copy.
    /// </summary>
    internal unsafe static void bql(ATL.CComVariant* pThis, tagVARIANT* pSrc)
    {
        int hr = VariantCopy((tagVARIANT*)pThis, pSrc);
        if (hr < 0)
        {
            *(short*)pThis = 10;
            *(int*)((byte*)pThis + 8) = hr;
            bov(hr);
        }
    }
    /// <summary>
    /// Copies the single 64-bit value at offset 0, which is the span's whole state.
    /// </summary>
    [SpecialName]
    internal unsafe static ATL.CFileTimeSpan* bqm(ATL.CFileTimeSpan* pThis, ATL.CFileTimeSpan* span)
    {
        *(long*)pThis = *(long*)span;
        return pThis;
    }
    /// <summary>
    /// Returns 0 without side effects.
    /// </summary>
    internal static int _AfxInitManaged()
    {
        return 0;
    }
    /// <summary>
    /// Assignment whose only step is passing pThis's member at byte offset 20 to cvy before
    /// returning pThis.
    /// </summary>
    [SpecialName]
    internal unsafe static CArchive* bqn(CArchive* pThis, CArchive* arSrc)
    {
        cvy((ATL.bg*)((byte*)pThis + 20));
        return pThis;
    }
    /// <summary>
    /// Returns pThis with no fields changed.
    /// </summary>
    [SpecialName]
    internal unsafe static CDumpContext* bqo(CDumpContext* pThis, CDumpContext* dcSrc)
    {
        return pThis;
    }
    /// <summary>
    /// Returns the pointer that cwd yields for the member at byte offset 12. bqy does the same for
    /// the same offset in the other exception type.
    /// </summary>
    internal unsafe static sbyte* bqt(std.logic_error* pThis)
    {
        return cwd((std.ca*)((byte*)pThis + 12));
    }
    internal unsafe static sbyte* bqy(std.runtime_error* pThis)
    {
        return cwd((std.ca*)((byte*)pThis + 12));
    }
    /// <summary>
    /// Releases a contiguous element range: the int at offset 4 is the first pointer and the int at
    /// offset 8 is the last. [first, last) goes to the four-argument bsj with pThis as the third
    /// argument, and then the block at first is deleted. Offsets 4, 8 and 12 are then zeroed, so a
    /// second call sees a null first and only rewrites zeros.
    /// </summary>
    internal unsafe static void brp(jace.OptionList* pThis)
    {
        jace.OptionList* firstSlot = (jace.OptionList*)((byte*)pThis + 4);
        uint first = (uint)(*(int*)firstSlot);
        if (first != 0u)
        {
            std._Nonscalar_ptr_iterator_tag tag = default(std._Nonscalar_ptr_iterator_tag);
            bsj((jace.dv*)first, (jace.dv*)(*(int*)((byte*)pThis + 8)), (std.dw*)pThis, tag);
            delete((void*)(*(int*)firstSlot));
        }

        *(int*)firstSlot = 0;
        *(int*)((byte*)pThis + 8) = 0;
        *(int*)((byte*)pThis + 12) = 0;
    }
    /// <summary>
    /// Same teardown as brp for the other container type. The range goes to bsj, the block is
    /// deleted, and offsets 4, 8 and 12 are reset to zero.
    /// </summary>
    internal unsafe static void brw(std.di* pThis)
    {
        uint first = (uint)(*(int*)((byte*)pThis + 4));
        if (first != 0u)
        {
            std._Nonscalar_ptr_iterator_tag tag = default(std._Nonscalar_ptr_iterator_tag);
            bsj((jace.dv*)first, (jace.dv*)(*(int*)((byte*)pThis + 8)), (std.dw*)pThis, tag);
            delete((void*)(*(int*)((byte*)pThis + 4)));
        }

        *(int*)((byte*)pThis + 4) = 0;
        *(int*)((byte*)pThis + 8) = 0;
        *(int*)((byte*)pThis + 12) = 0;
    }
    /// <summary>
    /// Frees the buffer pointer at offset 0 only when it differs from the inline buffer at offset
    /// 4, which lives inside the object itself. A null pointer reaches free, which does nothing
    /// with it.
    /// </summary>
    internal unsafe static void bry(ATL.dj* pThis)
    {
        sbyte* buffer = (sbyte*)(*(int*)pThis);
        if (buffer != (sbyte*)((byte*)pThis + 4))
        {
            free(buffer);
        }
    }
    /// <summary>
    /// Returns the current buffer: the inline buffer, a heap block, or null after bsd received a
    /// null string.
    /// </summary>
    internal unsafe static sbyte* brz(ATL.dj* pThis)
    {
        return (sbyte*)(*(int*)pThis);
    }
    /// <summary>
    /// Forwards to AfxGetStringManager and returns its string manager unchanged.
    /// </summary>
    internal unsafe static ATL.IAtlStringMgr* bsb()
    {
        return AfxGetStringManager();
    }
    /// <summary>
    /// Identical in effect to brw: destroys [first, last) through bsj, deletes the block and zeroes
    /// the three pointer slots.
    /// </summary>
    internal unsafe static void bsc(std.di* pThis)
    {
        uint first = (uint)(*(int*)((byte*)pThis + 4));
        if (first != 0u)
        {
            std._Nonscalar_ptr_iterator_tag tag = default(std._Nonscalar_ptr_iterator_tag);
            bsj((jace.dv*)first, (jace.dv*)(*(int*)((byte*)pThis + 8)), (std.dw*)pThis, tag);
            delete((void*)(*(int*)((byte*)pThis + 4)));
        }

        *(int*)((byte*)pThis + 4) = 0;
        *(int*)((byte*)pThis + 8) = 0;
        *(int*)((byte*)pThis + 12) = 0;
    }
    /// <summary>
    /// Converts the UTF-16 string psz into the object's byte buffer using code page
    /// nConvertCodePage. A null psz stores a null buffer pointer and converts nothing. The first
    /// attempt sizes the buffer at four bytes per unit, terminator included. For example, "abc"
    /// gives length 4 and nLength 16, which fits the 128-byte inline buffer; 40 characters need 41
    /// × 4 = 164 bytes and go to the heap.
    /// </summary>
    internal unsafe static void bsd(ATL.dj* pThis, char* psz, uint nConvertCodePage)
    {
        if (psz == null)
        {
            *(int*)pThis = 0;
        }
        else
        {
            int length = lstrlenW(psz) + 1;
            int nLength = length * 4;
            bsi((sbyte**)pThis, nLength, (sbyte*)((byte*)pThis + 4), 128);
            // Passing length, which counts the terminator, makes WideCharToMultiByte write a
            // terminating zero byte as well. A zero return means the conversion failed.
            if (WideCharToMultiByte(nConvertCodePage, 0u, psz, length, (sbyte*)(*(int*)pThis), nLength, null, null) == 0)
            {
                bool converted = false;
                // Only error 122 leads to a retry. A call with a null buffer and size 0 returns
                // the byte count needed, the buffer is resized to exactly that count, and the
                // conversion runs once more.
                if (GetLastError() == 122u)
                {
                    nLength = WideCharToMultiByte(nConvertCodePage, 0u, psz, length, null, 0, null, null);
                    bsi((sbyte**)pThis, nLength, (sbyte*)((byte*)pThis + 4), 128);
                    converted = WideCharToMultiByte(nConvertCodePage, 0u, psz, length, (sbyte*)(*(int*)pThis), nLength, null, null) != 0;
                }

                // Any other error, or a failed retry, is raised through bow, which reads the last
                // error left by the most recent failing call.
                if (!converted)
                {
                    bow();
                }
            }
        }
    }
    /// <summary>
    /// Destroys the range [_First, _Last) through the four-argument bsj, with pThis as the
    /// allocator argument. The storage block itself is not freed here.
    /// </summary>
    internal unsafe static void bse(std.di* pThis, jace.dv* _First, jace.dv* _Last)
    {
        std._Nonscalar_ptr_iterator_tag tag = default(std._Nonscalar_ptr_iterator_tag);
        bsj(_First, _Last, (std.dw*)pThis, tag);
    }
    /// <summary>
    /// Releases the block at _Ptr with delete.
    /// </summary>
    internal unsafe static void bsf(std.dw* pThis, jace.dv* _Ptr, uint __unnamed001)
    {
        delete((void*)_Ptr);
    }
    /// <summary>
    /// Frees pBuff unless it is the caller's fixed buffer. This is the same rule as bry, but the
    /// pointers are passed in rather than read from an object.
    /// </summary>
    internal unsafe static void bsh(sbyte* pBuff, sbyte* pszFixedBuffer, int nFixedBufferLength)
    {
        if (pBuff != pszFixedBuffer)
        {
            free(pBuff);
        }
    }
    /// <summary>
    /// Makes *ppBuff point at storage of at least nLength bytes, preferring the fixed buffer
    /// whenever nLength is at most nFixedBufferLength. A null ppBuff, a negative length or a null
    /// pszFixedBuffer is raised through bov before anything changes.
    /// </summary>
    internal unsafe static void bsi(sbyte** ppBuff, int nLength, sbyte* pszFixedBuffer, int nFixedBufferLength)
    {
        if (ppBuff == null)
        {
            bov(-2147024809);
        }

        if (nLength < 0)
        {
            bov(-2147024809);
        }

        if (pszFixedBuffer == null)
        {
            bov(-2147024809);
        }

        // There are four cases. A heap block that is too small is resized with _recalloc, which
        // keeps the old bytes. A heap block that fits is freed and the fixed buffer is used
        // instead. The fixed buffer, when too small, is replaced by a zeroed calloc block. The
        // fixed buffer, when it fits, is kept. A null current pointer takes the heap path, where
        // _recalloc then acts like calloc.
        uint current = (uint)(*(int*)ppBuff);
        if ((int)current != (int)pszFixedBuffer)
        {
            if (nLength > nFixedBufferLength)
            {
                sbyte* grown = (sbyte*)_recalloc((byte*)current, (uint)nLength, 1u);
                if (grown == null)
                {
                    // *ppBuff is replaced only after this check, so when _recalloc fails the old
                    // block is still recorded and still allocated while the error is thrown.
                    bov(-2147024882);
                }

                *(int*)ppBuff = (int)grown;
            }
            else
            {
                // Example with a 128-byte fixed buffer: a heap pointer and nLength 64 lead here,
                // the heap block is freed, and the fixed buffer takes its place.
                free((void*)current);
                *(int*)ppBuff = (int)pszFixedBuffer;
            }
        }
        else if (nLength > nFixedBufferLength)
        {
            *(int*)ppBuff = (int)calloc((uint)nLength, 1u);
        }
        else
        {
            *(int*)ppBuff = (int)pszFixedBuffer;
        }

        // Catches a null result from the calloc branch, where no earlier check ran, and raises it
        // as out of memory.
        if (*(int*)ppBuff == 0)
        {
            bov(-2147024882);
        }
    }
    /// <summary>
    /// Supplies a default-constructed iterator tag and forwards to the four-argument bsj.
    /// </summary>
    internal unsafe static void bsj(jace.dv* _First, jace.dv* _Last, std.dw* _Al)
    {
        std._Nonscalar_ptr_iterator_tag tag = default(std._Nonscalar_ptr_iterator_tag);
        bsj(_First, _Last, _Al, tag);
    }
    /// <summary>
    /// Returns a default tag value; neither x nor y is read.
    /// </summary>
    internal unsafe static std._Nonscalar_ptr_iterator_tag bsl(jace.dv** x, jace.dv** y)
    {
        return default(std._Nonscalar_ptr_iterator_tag);
    }
    internal unsafe static void bua(jace.JNIException* pThis)
    {
        @dee((jace.BaseException*)pThis);
    }
    /// <summary>
    /// Empty teardown: nothing is released at this level of the proxy.
    /// </summary>
    internal unsafe static void buu(jace.proxy.java.lang.Object* pThis)
    {
    }
    internal unsafe static void buw(jace.lu* pThis)
    {
        jace.lu* member = (jace.lu*)((byte*)pThis + 24);
        ccz(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bux(jace.lv* pThis)
    {
        jace.lv* member = (jace.lv*)((byte*)pThis + 24);
        cda(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bvb(jace.proxy.java.lang.CharSequence* pThis)
    {
    }
    internal unsafe static void bvd(jace.lw* pThis)
    {
        jace.lw* member = (jace.lw*)((byte*)pThis + 24);
        cdb(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bve(jace.lx* pThis)
    {
        jace.lx* member = (jace.lx*)((byte*)pThis + 24);
        cdc(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bvj(jace.proxy.java.lang.String* pThis)
    {
    }
    internal unsafe static void bvl(jace.ly* pThis)
    {
        jace.ly* member = (jace.ly*)((byte*)pThis + 24);
        cde(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// The same pattern, but the member sits at byte offset 32 instead of 24. Each wrapper
    /// hard-codes its own offset, so a layout change must be mirrored here.
    /// </summary>
    internal unsafe static void bvm(jace.lz* pThis)
    {
        jace.lz* member = (jace.lz*)((byte*)pThis + 32);
        cdf(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// Empty teardown for this service proxy. Its JObject part is released separately by ccn-style
    /// helpers such as cco and ccp.
    /// </summary>
    internal unsafe static void bvq(pmdp.DataService* pThis)
    {
    }
    internal unsafe static void bvs(jace.ma* pThis)
    {
        jace.ma* member = (jace.ma*)((byte*)pThis + 24);
        cdg(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bvt(jace.mb* pThis)
    {
        jace.mb* member = (jace.mb*)((byte*)pThis + 24);
        cdh(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bvx(pmdp.VersionService* pThis)
    {
    }
    internal unsafe static void bvz(jace.mc* pThis)
    {
        jace.mc* member = (jace.mc*)((byte*)pThis + 24);
        cdi(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bwa(jace.md* pThis)
    {
        jace.md* member = (jace.md*)((byte*)pThis + 24);
        cdj(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bwe(pmdp.ExportServiceObjectData* pThis)
    {
    }
    internal unsafe static void bwg(jace.me* pThis)
    {
        jace.me* member = (jace.me*)((byte*)pThis + 24);
        cdk(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bwh(jace.mf* pThis)
    {
        jace.mf* member = (jace.mf*)((byte*)pThis + 24);
        cdl(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bwl(jace.proxy.java.lang.Enum* pThis)
    {
    }
    internal unsafe static void bwn(jace.mg* pThis)
    {
        jace.mg* member = (jace.mg*)((byte*)pThis + 24);
        cdm(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bwo(jace.mh* pThis)
    {
        jace.mh* member = (jace.mh*)((byte*)pThis + 24);
        cdn(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bws(pmdp.ExportServiceObjectData_Type* pThis)
    {
    }
    internal unsafe static void bwu(jace.mi* pThis)
    {
        jace.mi* member = (jace.mi*)((byte*)pThis + 24);
        cdo(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// Offset 32 again; the wrappers alternate between offsets 24 and 32 according to their layout.
    /// </summary>
    internal unsafe static void bwv(jace.mj* pThis)
    {
        jace.mj* member = (jace.mj*)((byte*)pThis + 32);
        cdp(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bwz(pmdp.ExportServiceObjectData_DataType* pThis)
    {
    }
    internal unsafe static void bxb(jace.mk* pThis)
    {
        jace.mk* member = (jace.mk*)((byte*)pThis + 24);
        cdq(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bxc(jace.ml* pThis)
    {
        jace.ml* member = (jace.ml*)((byte*)pThis + 32);
        cdr(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bxg(pmdp.ExportServiceObjectData_SortingOrder* pThis)
    {
    }
    internal unsafe static void bxi(jace.mm* pThis)
    {
        jace.mm* member = (jace.mm*)((byte*)pThis + 24);
        cds(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bxj(jace.mn* pThis)
    {
        jace.mn* member = (jace.mn*)((byte*)pThis + 32);
        cdt(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bxn(pmdp.ExportServiceObjectCollection* pThis)
    {
    }
    internal unsafe static void bxp(jace.mo* pThis)
    {
        jace.mo* member = (jace.mo*)((byte*)pThis + 24);
        cdu(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bxq(jace.mp* pThis)
    {
        jace.mp* member = (jace.mp*)((byte*)pThis + 24);
        cdv(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bxu(pmdp.ExportServiceColumnData* pThis)
    {
    }
    internal unsafe static void bxw(jace.mq* pThis)
    {
        jace.mq* member = (jace.mq*)((byte*)pThis + 24);
        cdw(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bxx(jace.mr* pThis)
    {
        jace.mr* member = (jace.mr*)((byte*)pThis + 32);
        cdx(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void byb(pmdp.ExportServiceParameterData* pThis)
    {
    }
    internal unsafe static void byd(jace.ms* pThis)
    {
        jace.ms* member = (jace.ms*)((byte*)pThis + 24);
        cdy(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bye(jace.mt* pThis)
    {
        jace.mt* member = (jace.mt*)((byte*)pThis + 32);
        cdz(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void byi(pmdp.ExportServiceParameterData_Condition* pThis)
    {
    }
    internal unsafe static void byk(jace.mu* pThis)
    {
        jace.mu* member = (jace.mu*)((byte*)pThis + 24);
        cea(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void byl(jace.mv* pThis)
    {
        jace.mv* member = (jace.mv*)((byte*)pThis + 32);
        ceb(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void byp(pmdp.ExportServiceParameterData_ValueSource* pThis)
    {
    }
    internal unsafe static void byr(jace.mw* pThis)
    {
        jace.mw* member = (jace.mw*)((byte*)pThis + 24);
        cec(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bys(jace.mx* pThis)
    {
        jace.mx* member = (jace.mx*)((byte*)pThis + 32);
        ced(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void byw(pmdp.ExportServiceExecutionOption* pThis)
    {
    }
    internal unsafe static void byy(jace.my* pThis)
    {
        jace.my* member = (jace.my*)((byte*)pThis + 24);
        cee(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void byz(jace.mz* pThis)
    {
        jace.mz* member = (jace.mz*)((byte*)pThis + 24);
        cef(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// Empty; the result-page proxy's JObject release is done by ccp.
    /// </summary>
    internal unsafe static void bzd(pmdp.ExportServiceResultPage* pThis)
    {
    }
    internal unsafe static void bzf(jace.na* pThis)
    {
        jace.na* member = (jace.na*)((byte*)pThis + 24);
        ceg(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bzg(jace.nb* pThis)
    {
        jace.nb* member = (jace.nb*)((byte*)pThis + 24);
        ceh(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bzk(pmdp.DimensionData* pThis)
    {
    }
    internal unsafe static void bzm(jace.nc* pThis)
    {
        jace.nc* member = (jace.nc*)((byte*)pThis + 24);
        cei(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bzn(jace.nd* pThis)
    {
        jace.nd* member = (jace.nd*)((byte*)pThis + 32);
        cej(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bzr(pmdp.ESValueAccessor* pThis)
    {
    }
    internal unsafe static void bzt(jace.ne* pThis)
    {
        jace.ne* member = (jace.ne*)((byte*)pThis + 24);
        cek(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bzu(jace.nf* pThis)
    {
        jace.nf* member = (jace.nf*)((byte*)pThis + 24);
        cel(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void bzy(jace.proxy.java.lang.Number* pThis)
    {
    }
    internal unsafe static void caa(jace.ng* pThis)
    {
        jace.ng* member = (jace.ng*)((byte*)pThis + 24);
        cem(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cab(jace.nh* pThis)
    {
        jace.nh* member = (jace.nh*)((byte*)pThis + 24);
        cen(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void caf(jace.proxy.java.math.BigDecimal* pThis)
    {
    }
    internal unsafe static void cah(jace.ni* pThis)
    {
        jace.ni* member = (jace.ni*)((byte*)pThis + 24);
        ceo(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// Cleanup through cep, then a JObject release for the member at byte offset 32.
    /// </summary>
    internal unsafe static void cai(jace.nj* pThis)
    {
        jace.nj* member = (jace.nj*)((byte*)pThis + 32);
        cep(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cam(jace.proxy.java.math.BigInteger* pThis)
    {
    }
    internal unsafe static void cao(jace.nk* pThis)
    {
        jace.nk* member = (jace.nk*)((byte*)pThis + 24);
        ceq(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cap(jace.nl* pThis)
    {
        jace.nl* member = (jace.nl*)((byte*)pThis + 32);
        cer(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cat(jace.proxy.java.util.Date* pThis)
    {
    }
    internal unsafe static void cav(jace.nm* pThis)
    {
        jace.nm* member = (jace.nm*)((byte*)pThis + 24);
        ces(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void caw(jace.nn* pThis)
    {
        jace.nn* member = (jace.nn*)((byte*)pThis + 24);
        cet(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cba(jace.proxy.java.lang.Integer* pThis)
    {
    }
    internal unsafe static void cbc(jace.no* pThis)
    {
        jace.no* member = (jace.no*)((byte*)pThis + 24);
        ceu(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cbd(jace.np* pThis)
    {
        jace.np* member = (jace.np*)((byte*)pThis + 32);
        cev(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cbh(jace.proxy.java.lang.Boolean* pThis)
    {
    }
    internal unsafe static void cbj(jace.nq* pThis)
    {
        jace.nq* member = (jace.nq*)((byte*)pThis + 24);
        cew(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cbk(jace.nr* pThis)
    {
        jace.nr* member = (jace.nr*)((byte*)pThis + 24);
        cex(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// Releases the JObject embedded at byte offset 16 of the String proxy. The helpers that follow
    /// do the same at offset 8 or 16, depending on each type's layout.
    /// </summary>
    internal unsafe static void cbl(jace.proxy.java.lang.String* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    /// <summary>
    /// The Object proxy keeps its JObject at offset 8, so only that part is released.
    /// </summary>
    internal unsafe static void cbm(jace.proxy.java.lang.Object* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void cbn(jace.proxy.java.lang.Boolean* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void cbo(jace.proxy.java.util.Date* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void cbp(jace.proxy.java.math.BigDecimal* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void cbq(jace.proxy.java.lang.Integer* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void ccb(pmdp.ESValueAccessor* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void ccc(jace.proxy.java.math.BigInteger* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void ccd(pmdp.ExportServiceObjectData* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void cce(pmdp.ExportServiceObjectData_Type* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void ccf(pmdp.ExportServiceColumnData* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void ccg(pmdp.ExportServiceObjectData_DataType* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void cch(pmdp.ExportServiceObjectData_SortingOrder* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void cci(pmdp.ExportServiceParameterData* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void ccj(pmdp.ExportServiceParameterData_Condition* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void cck(pmdp.ExportServiceParameterData_ValueSource* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void ccl(pmdp.DimensionData* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 16));
    }
    internal unsafe static void ccm(pmdp.ExportServiceExecutionOption* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void ccn(pmdp.VersionService* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void cco(pmdp.ExportServiceObjectCollection* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    internal unsafe static void ccp(pmdp.ExportServiceResultPage* pThis)
    {
        @dce((jace.proxy.JObject*)((byte*)pThis + 8));
    }
    /// <summary>
    /// Returns the JClass that cgc yields.
    /// </summary>
    internal unsafe static jace.JClass* cfc(jace.kd* _this)
    {
        return cgc();
    }
    internal unsafe static _jarray* cfd(jace.kd* _this)
    {
        return (_jarray*)@dlu((jace.proxy.JObject*)_this);
    }
    /// <summary>
    /// Fills result with three ints: pThis as the parent, start as the current index, and end. No
    /// range check is made, so start may exceed end.
    /// </summary>
    internal unsafe static jace.kd.Iterator* cfe(jace.kd* pThis, jace.kd.Iterator* result, int start, int end)
    {
        *(int*)result = (int)pThis;
        *(int*)((byte*)result + 4) = start;
        *(int*)((byte*)result + 8) = end;
        return result;
    }
    internal unsafe static jace.JClass* cfj(jace.ke* _this)
    {
        return cge();
    }
    internal unsafe static _jarray* cfk(jace.ke* _this)
    {
        return (_jarray*)@dlu((jace.proxy.JObject*)_this);
    }
    internal unsafe static void cfl(jace.kd.Iterator* pThis)
    {
    }
    /// <summary>
    /// Inequality test for these iterators. Two iterators match when the parent at offset 0 and the
    /// index at offset 4 are equal; the end at offset 8 is not compared. For example, {p, 3, 9}
    /// against {p, 3, 7} gives false, and against {p, 4, 9} gives true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool cfm(jace.kd.Iterator* pThis, jace.kd.Iterator* it)
    {
        uint same;
        if (*(int*)pThis == *(int*)it && *(int*)((byte*)pThis + 4) == *(int*)((byte*)it + 4))
        {
            same = 1u;
        }
        else
        {
            same = 0u;
        }

        return (byte)same == 0;
    }
    /// <summary>
    /// Prefix increment. pThis's own index advances first, and then result receives a copy of the
    /// advanced state: {p, 2, 10} becomes {p, 3, 10} in both. The end index is not checked here, so
    /// stopping is left to the comparison.
    /// </summary>
    internal unsafe static jace.kd.Iterator* cfn(jace.kd.Iterator* pThis, jace.kd.Iterator* result)
    {
        *(int*)((byte*)pThis + 4) = *(int*)((byte*)pThis + 4) + 1;
        int index = *(int*)((byte*)pThis + 4);
        *(int*)result = *(int*)pThis;
        *(int*)((byte*)result + 4) = index;
        *(int*)((byte*)result + 8) = *(int*)((byte*)pThis + 8);
        return result;
    }
    internal unsafe static jace.JClass* cfq(jace.ns* _this)
    {
        return cgj();
    }
    /// <summary>
    /// Same iterator construction as cfe, for the other parent type.
    /// </summary>
    internal unsafe static jace.ns.Iterator* cfr(jace.ns* pThis, jace.ns.Iterator* result, int start, int end)
    {
        *(int*)result = (int)pThis;
        *(int*)((byte*)result + 4) = start;
        *(int*)((byte*)result + 8) = end;
        return result;
    }
    internal unsafe static void cft(jace.ns.Iterator* pThis)
    {
    }
    /// <summary>
    /// Same inequality rule as cfm: parent and index decide, and the end is ignored.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool cfu(jace.ns.Iterator* pThis, jace.ns.Iterator* it)
    {
        uint same;
        if (*(int*)pThis == *(int*)it && *(int*)((byte*)pThis + 4) == *(int*)((byte*)it + 4))
        {
            same = 1u;
        }
        else
        {
            same = 0u;
        }

        return (byte)same == 0;
    }
    /// <summary>
    /// Same prefix increment as cfn: pThis advances, then result gets a copy.
    /// </summary>
    internal unsafe static jace.ns.Iterator* cfv(jace.ns.Iterator* pThis, jace.ns.Iterator* result)
    {
        *(int*)((byte*)pThis + 4) = *(int*)((byte*)pThis + 4) + 1;
        int index = *(int*)((byte*)pThis + 4);
        *(int*)result = *(int*)pThis;
        *(int*)((byte*)result + 4) = index;
        *(int*)((byte*)result + 8) = *(int*)((byte*)pThis + 8);
        return result;
    }
    internal unsafe static void cgd(jace.kd* _this, int begin, int end)
    {
    }
    /// <summary>
    /// Constructor storing parent_, begin_ as the current index, and end_, in that offset order.
    /// </summary>
    internal unsafe static jace.kd.Iterator* cgf(jace.kd.Iterator* _this, jace.kd* parent_, int begin_, int end_)
    {
        *(int*)_this = (int)parent_;
        *(int*)((byte*)_this + 4) = begin_;
        *(int*)((byte*)_this + 8) = end_;
        return _this;
    }
    /// <summary>
    /// Copy assignment of all three ints, the end index included, even though the comparisons
    /// ignore it.
    /// </summary>
    [SpecialName]
    internal unsafe static jace.kd.Iterator* cgf(jace.kd.Iterator* pThis, jace.kd.Iterator* it)
    {
        *(int*)pThis = *(int*)it;
        *(int*)((byte*)pThis + 4) = *(int*)((byte*)it + 4);
        *(int*)((byte*)pThis + 8) = *(int*)((byte*)it + 8);
        return pThis;
    }
    /// <summary>
    /// Equality test using the same parent-and-index rule as cfm, so for any pair cgg and cfm
    /// return opposite results.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool cgg(jace.kd.Iterator* pThis, jace.kd.Iterator* it)
    {
        uint same;
        if (*(int*)pThis == *(int*)it && *(int*)((byte*)pThis + 4) == *(int*)((byte*)it + 4))
        {
            same = 1u;
        }
        else
        {
            same = 0u;
        }

        return same != 0;
    }
    internal unsafe static void cgk(jace.ns* _this, int begin, int end)
    {
    }
    /// <summary>
    /// Constructor for the other iterator type, with the same three-int layout.
    /// </summary>
    internal unsafe static jace.ns.Iterator* cgl(jace.ns.Iterator* _this, jace.ns* parent_, int begin_, int end_)
    {
        *(int*)_this = (int)parent_;
        *(int*)((byte*)_this + 4) = begin_;
        *(int*)((byte*)_this + 8) = end_;
        return _this;
    }
    /// <summary>
    /// Copies parent, index and end from it into pThis.
    /// </summary>
    [SpecialName]
    internal unsafe static jace.ns.Iterator* cgl(jace.ns.Iterator* pThis, jace.ns.Iterator* it)
    {
        *(int*)pThis = *(int*)it;
        *(int*)((byte*)pThis + 4) = *(int*)((byte*)it + 4);
        *(int*)((byte*)pThis + 8) = *(int*)((byte*)it + 8);
        return pThis;
    }
    /// <summary>
    /// Equality counterpart of cfu; the two return opposite results for the same pair.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool cgm(jace.ns.Iterator* pThis, jace.ns.Iterator* it)
    {
        uint same;
        if (*(int*)pThis == *(int*)it && *(int*)((byte*)pThis + 4) == *(int*)((byte*)it + 4))
        {
            same = 1u;
        }
        else
        {
            same = 0u;
        }

        return same != 0;
    }
    internal unsafe static void cgw(jace.kd* _this, int begin, int end)
    {
    }
    internal unsafe static _jarray* cgx(jace.ns* _this)
    {
        return (_jarray*)@dlu((jace.proxy.JObject*)_this);
    }
    internal unsafe static void cgy(jace.ns* _this, int begin, int end)
    {
    }
    /// <summary>
    /// Empty teardown for the pmdp112 service proxy, matching the pmdp one.
    /// </summary>
    internal unsafe static void clu(pmdp112.DataService* pThis)
    {
    }
    internal unsafe static void clw(jace.rs* pThis)
    {
        jace.rs* member = (jace.rs*)((byte*)pThis + 24);
        cpy(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void clx(jace.rt* pThis)
    {
        jace.rt* member = (jace.rt*)((byte*)pThis + 24);
        cpz(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cmb(pmdp112.ExportServiceObjectData* pThis)
    {
    }
    internal unsafe static void cmd(jace.ru* pThis)
    {
        jace.ru* member = (jace.ru*)((byte*)pThis + 24);
        cqa(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cme(jace.rv* pThis)
    {
        jace.rv* member = (jace.rv*)((byte*)pThis + 24);
        cqb(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cmi(pmdp112.ExportServiceObjectData_Type* pThis)
    {
    }
    internal unsafe static void cmk(jace.rw* pThis)
    {
        jace.rw* member = (jace.rw*)((byte*)pThis + 24);
        cqc(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// The same pattern at byte offset 32.
    /// </summary>
    internal unsafe static void cml(jace.rx* pThis)
    {
        jace.rx* member = (jace.rx*)((byte*)pThis + 32);
        cqd(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cmp(pmdp112.ExportServiceObjectData_DataType* pThis)
    {
    }
    internal unsafe static void cmr(jace.ry* pThis)
    {
        jace.ry* member = (jace.ry*)((byte*)pThis + 24);
        cqe(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cms(jace.rz* pThis)
    {
        jace.rz* member = (jace.rz*)((byte*)pThis + 32);
        cqf(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cmw(pmdp112.ExportServiceObjectData_SortingOrder* pThis)
    {
    }
    internal unsafe static void cmy(jace.sa* pThis)
    {
        jace.sa* member = (jace.sa*)((byte*)pThis + 24);
        cqg(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cmz(jace.sb* pThis)
    {
        jace.sb* member = (jace.sb*)((byte*)pThis + 32);
        cqh(member);
        @dce((jace.proxy.JObject*)member);
    }
    internal unsafe static void cnd(pmdp112.ExportServiceObjectCollection* pThis)
    {
    }
    internal unsafe static void cnf(jace.sc* pThis)
    {
        jace.sc* member = (jace.sc*)((byte*)pThis + 24);
        cqi(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// Cleanup through cqj for the member at byte offset 24, then its JObject release.
    /// </summary>
    internal unsafe static void cng(jace.sd* pThis)
    {
        jace.sd* member = (jace.sd*)((byte*)pThis + 24);
        cqj(member);
        @dce((jace.proxy.JObject*)member);
    }
    /// <summary>
    /// Empty teardown; nothing is released at this level.
    /// </summary>
    internal unsafe static void cnk(pmdp112.ExportServiceColumnData* pThis)
    {
    }
}
