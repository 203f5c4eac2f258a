/* Stand-in for dnsapi.dll under Mono: DnsQuery_W and DnsRecordListFree only, as
   clsEmlVerify.DNSLookUp calls them. It asks a real DNS server through the C resolver library:
   the server named by INHALER_DNS_SERVER (default 127.0.0.1) on INHALER_DNS_PORT (default 53).
   Each answer record is laid out as the program's DNS structure reads it: pAddress is the host
   name (UTF-8) for MX, CNAME and NS records and the IPv4 address for A records; pOther0 is the MX
   preference. A name that does not exist gives 9003, a name without such records 9501. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <arpa/inet.h>
#include <netinet/in.h>
#include <arpa/nameser.h>
#include <resolv.h>
#include <netdb.h>

typedef struct dns_record {
    struct dns_record *pNext;
    char *pName;
    uint16_t wType;
    uint16_t wDataLength;
    uint32_t flags;
    uint32_t dwTtl;
    uint32_t dwReserved;
    intptr_t pAddress;
    intptr_t pOther[6];
} dns_record;

static void to_utf8(const void *name, char *out, size_t size)
{
    const unsigned char *b = name;
    size_t i = 0;
    if (b[0] != 0 && b[1] == 0) {           /* UTF-16: the names asked are ASCII */
        const uint16_t *w = name;
        for (; w[i] && i + 1 < size; i++) out[i] = (char)w[i];
        out[i] = 0;
    } else {
        strncpy(out, (const char *)b, size - 1);
        out[size - 1] = 0;
    }
}

int DnsQuery_W(const void *name, uint16_t type, uint32_t options, void *servers, dns_record **results, void *reserved)
{
    char host[NS_MAXDNAME], exp[NS_MAXDNAME];
    unsigned char answer[NS_PACKETSZ * 8];
    struct __res_state st;
    ns_msg msg;
    ns_rr rr;
    dns_record *head = NULL, **tail = &head;
    const char *server = getenv("INHALER_DNS_SERVER"), *port = getenv("INHALER_DNS_PORT");
    int len, i;

    *results = NULL;
    to_utf8(name, host, sizeof host);
    memset(&st, 0, sizeof st);
    if (res_ninit(&st) != 0) return 9002;
    st.nscount = 1;
    st.nsaddr_list[0].sin_family = AF_INET;
    st.nsaddr_list[0].sin_port = htons(port && *port ? atoi(port) : 53);
    inet_pton(AF_INET, server && *server ? server : "127.0.0.1", &st.nsaddr_list[0].sin_addr);
    st.retry = 2;
    st.retrans = 2;
    len = res_nquery(&st, host, ns_c_in, type, answer, sizeof answer);
    res_nclose(&st);
    if (len < 0) {
        if (st.res_h_errno == HOST_NOT_FOUND) return 9003;
        if (st.res_h_errno == NO_DATA) return 9501;
        return 9002;
    }
    if (ns_initparse(answer, len, &msg) != 0) return 9002;
    for (i = 0; i < ns_msg_count(msg, ns_s_an); i++) {
        dns_record *r;
        if (ns_parserr(&msg, ns_s_an, i, &rr) != 0) break;
        r = calloc(1, sizeof *r);
        r->pName = strdup(ns_rr_name(rr));
        r->wType = ns_rr_type(rr);
        r->dwTtl = ns_rr_ttl(rr);
        r->wDataLength = ns_rr_rdlen(rr);
        switch (ns_rr_type(rr)) {
        case ns_t_a:
            r->pAddress = (intptr_t)(int32_t)(*(const uint32_t *)ns_rr_rdata(rr));
            break;
        case ns_t_mx:
            r->pOther[0] = ns_get16(ns_rr_rdata(rr));
            if (dn_expand(ns_msg_base(msg), ns_msg_end(msg), ns_rr_rdata(rr) + 2, exp, sizeof exp) >= 0)
                r->pAddress = (intptr_t)strdup(exp);
            break;
        case ns_t_cname:
        case ns_t_ns:
        case ns_t_soa:
            if (dn_expand(ns_msg_base(msg), ns_msg_end(msg), ns_rr_rdata(rr), exp, sizeof exp) >= 0)
                r->pAddress = (intptr_t)strdup(exp);
            break;
        }
        *tail = r;
        tail = &r->pNext;
    }
    if (head == NULL) return 9501;
    *results = head;
    return 0;
}

void DnsRecordListFree(dns_record *list, int freeType)
{
    while (list) {
        dns_record *next = list->pNext;
        free(list->pName);
        if (list->wType != ns_t_a) free((void *)list->pAddress);
        free(list);
        list = next;
    }
}
